Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Numbered implicitly 0 to 2, so reordering members changes their values.
    ''' </summary>
    Public Enum FillInFieldAppendType
        DoNotAddNewValues
        AlwaysAddNewValues
        UseSharePointDefault
    End Enum
End Namespace
