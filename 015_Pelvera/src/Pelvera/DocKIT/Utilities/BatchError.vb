' Pairs an error code with its description, both public fields set together by the constructor.
Namespace Pelvera.DocKIT.Utilities
	Public Structure BatchError
		Public ErrorCode As String
		Public ErrorDescription As String

		Public Sub New(errorCode As String, errorDescription As String)
			Me.ErrorCode = errorCode
			Me.ErrorDescription = errorDescription
		End Sub
	End Structure
End Namespace
