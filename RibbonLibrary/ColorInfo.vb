''' <summary>
''' A category colour and the name shown beside its swatch in a colour list.
''' </summary>
Public Class ColorInfo

    Public Sub New(ByVal color As Color, ByVal name As String)
        Me.Color = color
        Me.Name = name
    End Sub

    Public Property Color As Color

    Public Property Name As String

End Class
