Namespace My.Resources

    ''' <summary>
    ''' The dialogs' strings. IrZIY and TERhX name strings whose table is hidden: they answer an
    ''' empty string.
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property vd_msgPT() As String
            Get
                Return ResourceManager.GetString("vd_msgPT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property vd_pleaseSelectSrvr() As String
            Get
                Return ResourceManager.GetString("vd_pleaseSelectSrvr", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property vd_msgPW() As String
            Get
                Return ResourceManager.GetString("vd_msgPW", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property vd_msgPX() As String
            Get
                Return ResourceManager.GetString("vd_msgPX", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property vd_UIComText() As String
            Get
                Return ResourceManager.GetString("vd_UIComText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property vd_initializingproilefailed() As String
            Get
                Return ResourceManager.GetString("vd_initializingproilefailed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property vd_problemdecryptingpassword() As String
            Get
                Return ResourceManager.GetString("vd_problemdecryptingpassword", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property vd_pleaseReEnterPass() As String
            Get
                Return ResourceManager.GetString("vd_pleaseReEnterPass", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IrZIY() As String
            Get
                Return String.Empty
            End Get
        End Property

        Friend ReadOnly Property TERhX() As String
            Get
                Return String.Empty
            End Get
        End Property

    End Module

End Namespace
