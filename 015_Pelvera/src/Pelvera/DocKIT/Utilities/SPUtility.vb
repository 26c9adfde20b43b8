' Converts text to a Version or a Boolean without throwing, logging any exception and falling back
' to a default.
Imports Pelvera.DocKIT.Core
Imports Pelvera.DocKIT.Core.Logging

Namespace Pelvera.DocKIT.Utilities
	Public Class SPUtility
		Public Shared Function ConvertToVersion(versionString As String) As Version
			Dim firstDotIndex As Integer = -1
			Dim majorVersion As Integer = 0, minorVersion As Integer = 0
			Dim version As New Version()

			Try
				firstDotIndex = versionString.IndexOf("."c)
				' Splits at the first dot only: "3.5" gives 3.5, but "12.0.4518" leaves "0.4518"
				' for the minor part, which fails to parse, so the result is 12.0; text with no
				' dot gets a minor of 0.
				If firstDotIndex > -1 Then
					Integer.TryParse(versionString.Substring(0, firstDotIndex), majorVersion)
					Integer.TryParse(versionString.Substring(firstDotIndex + 1), minorVersion)
				Else
					Integer.TryParse(versionString, majorVersion)
				End If
				' A null input or a negative part throws; the error is logged and the initial
				' Version 0.0 is returned.
				version = New Version(majorVersion, minorVersion)
			Catch ex As Exception
				LogService.ActiveLogWriter.WriteError(Guid.Empty, SharedValues.Namespace & SharedValues.Dot & SharedValues.Cls_SPUtility, SharedValues.Mtd_ConvertToVersion, ex.Message, versionString, CStr(firstDotIndex))
			End Try

			Return version
		End Function

		Public Shared Function ConvertToBoolean(value As String, [default] As Boolean) As Boolean
			Dim retBoolean As Boolean = [default]
			Try
				' TryParse sets retBoolean to False on failure, so the default has to be restored
				' here.
				If Not Boolean.TryParse(value, retBoolean) Then
					retBoolean = [default]
				End If
			Catch ex As Exception
				LogService.ActiveLogWriter.WriteError(Guid.Empty, SharedValues.Namespace & SharedValues.Dot & SharedValues.Cls_SPUtility, SharedValues.Mtd_ConvertToBoolean, ex.Message)
			End Try
			Return retBoolean
		End Function
	End Class
End Namespace
