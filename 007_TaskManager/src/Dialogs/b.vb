Namespace Dialogs
    ' Accessors of the hidden string table of the resources; the table itself is absent, so each returns an empty string.
    Friend NotInheritable Class b
        Friend Shared Function aa() As String
            Return String.Empty
        End Function
        Friend Shared Function ab() As String
            Return String.Empty
        End Function
        Friend Shared Function ac() As String
            Return String.Empty
        End Function
        Friend Shared Function ad() As String
            Return String.Empty
        End Function
        Friend Shared Function ae() As String
            Return String.Empty
        End Function
        Friend Shared Function af() As String
            Return String.Empty
        End Function
        Friend Shared Function ag() As String
            Return String.Empty
        End Function
        Friend Shared Function ah() As String
            Return String.Empty
        End Function
        Friend Shared Function g() As String
            Return String.Empty
        End Function
        Friend Shared Function i() As String
            Return String.Empty
        End Function
        Friend Shared Function j() As String
            Return String.Empty
        End Function
        Friend Shared Function k() As String
            Return String.Empty
        End Function
        Friend Shared Function l() As String
            Return String.Empty
        End Function
        Friend Shared Function m() As String
            Return String.Empty
        End Function
        Friend Shared Function n() As String
            Return String.Empty
        End Function
        Friend Shared Function p() As String
            Return String.Empty
        End Function
        Friend Shared Function q() As String
            Return String.Empty
        End Function
        Friend Shared Function r() As String
            Return String.Empty
        End Function
        Friend Shared Function t() As String
            Return String.Empty
        End Function
        Friend Shared Function u() As String
            Return String.Empty
        End Function
        Friend Shared Function v() As String
            Return String.Empty
        End Function
        Friend Shared Function w() As String
            Return String.Empty
        End Function
        Friend Shared Function x() As String
            Return String.Empty
        End Function
        Friend Shared Function y() As String
            Return String.Empty
        End Function
        Friend Shared Function z() As String
            Return String.Empty
        End Function
        Friend Shared Function ª() As String
            Return String.Empty
        End Function
        Friend Shared Function µ() As String
            Return String.Empty
        End Function
        Friend Shared Function º() As String
            Return String.Empty
        End Function
        Friend Shared Function Έ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ή() As String
            Return String.Empty
        End Function
        Friend Shared Function Ί() As String
            Return String.Empty
        End Function
        Friend Shared Function Ό() As String
            Return String.Empty
        End Function
        Friend Shared Function Ύ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ώ() As String
            Return String.Empty
        End Function
        Friend Shared Function ΐ() As String
            Return String.Empty
        End Function
        Friend Shared Function Α() As String
            Return String.Empty
        End Function
        Friend Shared Function Β() As String
            Return String.Empty
        End Function
        Friend Shared Function Γ() As String
            Return String.Empty
        End Function
        Friend Shared Function Δ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ε() As String
            Return String.Empty
        End Function
        Friend Shared Function Ζ() As String
            Return String.Empty
        End Function
        Friend Shared Function Η() As String
            Return String.Empty
        End Function
        Friend Shared Function Θ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ι() As String
            Return String.Empty
        End Function
        Friend Shared Function Κ() As String
            Return String.Empty
        End Function
        Friend Shared Function Λ() As String
            Return String.Empty
        End Function
        Friend Shared Function Μ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ξ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ο() As String
            Return String.Empty
        End Function
        Friend Shared Function Π() As String
            Return String.Empty
        End Function
        Friend Shared Function Ρ() As String
            Return String.Empty
        End Function
        Friend Shared Function Σ() As String
            Return String.Empty
        End Function
        Friend Shared Function Τ() As String
            Return String.Empty
        End Function
        Friend Shared Function Υ() As String
            Return String.Empty
        End Function
        Friend Shared Function Φ() As String
            Return String.Empty
        End Function
        Friend Shared Function Χ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ψ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ω() As String
            Return String.Empty
        End Function
        Friend Shared Function Ϊ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ϋ() As String
            Return String.Empty
        End Function
        Friend Shared Function ά() As String
            Return String.Empty
        End Function
        Friend Shared Function ΰ() As String
            Return String.Empty
        End Function
        Friend Shared Function ν() As String
            Return String.Empty
        End Function
        Friend Shared Function ς() As String
            Return String.Empty
        End Function
        Friend Shared Function Ё() As String
            Return String.Empty
        End Function
        Friend Shared Function Ђ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ѓ() As String
            Return String.Empty
        End Function
        Friend Shared Function Є() As String
            Return String.Empty
        End Function
        Friend Shared Function Ѕ() As String
            Return String.Empty
        End Function
        Friend Shared Function І() As String
            Return String.Empty
        End Function
        Friend Shared Function Ї() As String
            Return String.Empty
        End Function
        Friend Shared Function Ј() As String
            Return String.Empty
        End Function
        Friend Shared Function Љ() As String
            Return String.Empty
        End Function
        Friend Shared Function Њ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ћ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ќ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ў() As String
            Return String.Empty
        End Function
        Friend Shared Function Џ() As String
            Return String.Empty
        End Function
        Friend Shared Function А() As String
            Return String.Empty
        End Function
        Friend Shared Function Б() As String
            Return String.Empty
        End Function
        Friend Shared Function В() As String
            Return String.Empty
        End Function
        Friend Shared Function Г() As String
            Return String.Empty
        End Function
        Friend Shared Function Д() As String
            Return String.Empty
        End Function
        Friend Shared Function Е() As String
            Return String.Empty
        End Function
    End Class
End Namespace
