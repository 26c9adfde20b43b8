' Names and texts SPList reads; written from their callers.

Namespace Pelvera.DocKIT.Utilities
    Partial Class SPList

        Private Const EnableMinorVersionCount As String = "MajorWithMinorVersionsLimit"
        Private Const ERR_FIELD_BUILD_SCHEMA_FAIL As String = "Err field build schema fail"
        Private Const ModerationStatusFieldName As String = "_ModerationStatus"

    End Class
End Namespace
