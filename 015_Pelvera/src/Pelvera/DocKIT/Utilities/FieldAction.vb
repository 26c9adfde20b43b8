Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' No explicit values, so members are numbered 0, 1 and 2 in order.
    ''' </summary>
    Public Enum FieldAction
        FieldDoNotCreater
        FieldCreater
        FieldIntelligent
    End Enum
End Namespace
