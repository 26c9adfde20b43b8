Namespace XPathHelpers
    ' The encoded string table of this namespace is not part of these sources. The getter the
    ' files call is declared so that they compile; nothing is decoded, so it returns an empty string.
    Friend NotInheritable Class ke
        Friend Shared Function frc() As String
            Return String.Empty
        End Function
    End Class
End Namespace
