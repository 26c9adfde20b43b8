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
		''' <summary>The task summary's name for a site signed in through an ADFS 2012 federation server.</summary>
		ADFS2012 = Federated
	End Enum
End Namespace
