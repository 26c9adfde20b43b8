Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Log source and messages of the field creator.
    ''' </summary>
    Friend NotInheritable Class ErrorMessages
        Friend Const EXCEP_LOGGER_TAG As String = "SPFieldCreatorInfo"
        Friend Const CREATE_FIELD_SCHEMA_FAILED As String = "Creating the field schema failed"
    End Class
End Namespace
