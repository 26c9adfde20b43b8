Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Explicit values 0 to 3, one choice each, not flags.
    ''' </summary>
    Public Enum Command
        OverWrite = 0
        DonotOverwrite = 1
        HigherProcifiency = 2
        DefaultAction = 3
    End Enum
End Namespace
