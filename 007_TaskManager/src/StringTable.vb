    ' Accessors of the hidden string table of the splash and about screens; the table itself is absent, so each returns an empty string.
    Friend NotInheritable Class StringTable
        Friend Shared Function ActionLabelName() As String
            Return String.Empty
        End Function
        Friend Shared Function ActionLabelText() As String
            Return String.Empty
        End Function
        Friend Shared Function CopyRightLabelName() As String
            Return String.Empty
        End Function
        Friend Shared Function CopyRightLabelText() As String
            Return String.Empty
        End Function
        Friend Shared Function CopyRightSeparator() As String
            Return String.Empty
        End Function
        Friend Shared Function DefaultFontName() As String
            Return String.Empty
        End Function
        Friend Shared Function FormIconKey() As String
            Return String.Empty
        End Function
        Friend Shared Function FormName() As String
            Return String.Empty
        End Function
        Friend Shared Function GroupBoxName() As String
            Return String.Empty
        End Function
        Friend Shared Function LicenseInfoLabelName() As String
            Return String.Empty
        End Function
        Friend Shared Function LogoPictureBoxName() As String
            Return String.Empty
        End Function
        Friend Shared Function ProductNameLabelName() As String
            Return String.Empty
        End Function
        Friend Shared Function ProductNameLabelText() As String
            Return String.Empty
        End Function
        Friend Shared Function VersionLabelName() As String
            Return String.Empty
        End Function
        Friend Shared Function VersionLabelText() As String
            Return String.Empty
        End Function
        Friend Shared Function VersionPrefix() As String
            Return String.Empty
        End Function
    End Class
