Namespace Pelvera.DocKIT.Utilities.RequestManagement
#Region "Namespaces"
#End Region

    ''' <summary>
    ''' The brackets escape the VB keyword Default. It is value 0, which is also the value of an
    ''' unset field.
    ''' </summary>
    Public Enum StsProvider
		[Default]
		Federated
		Office365
		SharePointOnPremises = [Default]
		SharePointOnline = Office365
	End Enum
End Namespace
