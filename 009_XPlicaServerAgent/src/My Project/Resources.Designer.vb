' The agent's images. The art is missing: each image is a blank placeholder of the size the
' window shows it at.
Namespace My.Resources

    Friend Module Resources

        Private Function Blank(ByVal size As Integer) As System.Drawing.Bitmap
            Return New System.Drawing.Bitmap(size, size)
        End Function

        Friend ReadOnly Property WSYellow() As System.Drawing.Bitmap
            Get
                Return Blank(48)
            End Get
        End Property

        Friend ReadOnly Property WSRed() As System.Drawing.Bitmap
            Get
                Return Blank(48)
            End Get
        End Property

        Friend ReadOnly Property Available() As System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property

        Friend ReadOnly Property notavailable() As System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property

        Friend ReadOnly Property Restore() As System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property

        Friend ReadOnly Property Delete() As System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property

        Friend ReadOnly Property ViewSampleFilesIcon() As System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property

    End Module

End Namespace
