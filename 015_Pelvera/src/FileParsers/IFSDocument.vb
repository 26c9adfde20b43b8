Namespace FileParsers
    ''' <summary>
    ''' Friend, so it is visible only inside its own assembly; its property types come from
    ''' Pelvera.DocKIT.Utilities.FileSystem.
    ''' </summary>
    Friend Interface IFSDocument
        Property CustomProperties() As Pelvera.DocKIT.Utilities.FileSystem.IFSCustomProperties
        ''' <summary>
        ''' Typed String, not Boolean, so callers read text rather than a true or false value.
        ''' </summary>
        Property IsOleFile As String
        Property SummaryProperties() As Pelvera.DocKIT.Utilities.FileSystem.IFSSummaryProperties
        Property AdvancedProperties() As Pelvera.DocKIT.Utilities.FileSystem.IFSAdvancedProperties

        Sub Close(ByVal SaveBeforeClose As Boolean)
        Sub Open(ByVal sFileName As String, ByVal _ReadOnly As Boolean)

    End Interface
End Namespace
