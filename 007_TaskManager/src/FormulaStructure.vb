''' <summary>
''' Holds a formula name, a list of string parameters and five integer counters, each exposed
''' through a property that reads or writes its private field directly with no checks.
''' </summary>
Public Class FormulaStructure

    ''' <summary>
    ''' The integer counters start at zero, and nothing keeps them consistent with each other or
    ''' with the parameter list.
    ''' </summary>
    Private _position As Integer = 0
    Private _comma As Integer = 0
    Private _quotes As Integer = 0
    ''' <summary>
    ''' Has no initializer, so it is Nothing until the Parameter setter assigns a list; adding items
    ''' before then throws.
    ''' </summary>
    Private _parameter As System.Collections.Generic.List(Of String)
    Private _openParenthesis As Integer = 0
    Private _closeParenthesis As Integer = 0
    ''' <summary>
    ''' Starts empty rather than Nothing, so reading FormulaName before it is set returns an empty
    ''' string.
    ''' </summary>
    Private _formulaName As String = String.Empty

    Public Sub New()

    End Sub

    Public Property FormulaName() As String
        Get
            Return _formulaName
        End Get
        Set(ByVal value As String)
            _formulaName = value
        End Set
    End Property

    Public Property OpenParenthesis() As Integer
        Get
            Return _openParenthesis
        End Get
        Set(ByVal value As Integer)
            _openParenthesis = value
        End Set
    End Property

    Public Property CloseParenthesis() As Integer
        Get
            Return _closeParenthesis
        End Get
        Set(ByVal value As Integer)
            _closeParenthesis = value
        End Set
    End Property

    Public Property Comma() As Integer
        Get
            Return _comma
        End Get
        Set(ByVal value As Integer)
            _comma = value
        End Set
    End Property

    Public Property Quotes() As Integer
        Get
            Return _quotes
        End Get
        Set(ByVal value As Integer)
            _quotes = value
        End Set
    End Property

    Public Property Position() As Integer
        Get
            Return _position
        End Get
        Set(ByVal value As Integer)
            _position = value
        End Set
    End Property

    ''' <summary>
    ''' The getter and setter hand over the list reference itself, so changes through either are
    ''' seen by every holder of that list.
    ''' </summary>
    Public Property Parameter() As System.Collections.Generic.List(Of String)
        Get
            Return _parameter
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of String))
            _parameter = value
        End Set
    End Property

End Class
