Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Values 0 to 2 are fixed explicitly, so stored numbers stay stable.
    ''' </summary>
    Public Enum ConnectionType
        ConnectedThroughCollator = 0
        ConectedThroughProduct = 1
        ConnectedThroughProductWithoutWS = 2
    End Enum
End Namespace
