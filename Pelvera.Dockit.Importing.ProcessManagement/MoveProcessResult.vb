''' <summary>
''' How a move run ended, and which security model the moved items were given; a run's results
''' file holds the number.
''' </summary>
Public Enum MoveProcessResult
    CompleteSuccess
    CompleteWithErrors
    Cancelled
    DMS
    SharePointLOB
    ItemSecurity
End Enum
