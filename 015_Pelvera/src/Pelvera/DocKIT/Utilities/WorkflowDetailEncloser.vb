' Carries a list of workflow details together with an error message.
Namespace Pelvera.DocKIT.Utilities
Public Class WorkflowDetailEncloser
    Public Property WorkflowDetails As List(Of Pelvera.DocKIT.Utilities.XPlicaListManagement12.WorkflowDetails)
    Public Property ErrorMessage As String
End Class
End Namespace
