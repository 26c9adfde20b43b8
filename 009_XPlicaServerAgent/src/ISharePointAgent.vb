Imports System.ServiceModel

''' <summary>
''' The agent's service contract, as Dockit's performance tuner pages call it (SOAP 1.1 over
''' BasicHttpBinding at http://host:port/SPHost).
''' </summary>
<ServiceContract()>
Public Interface ISharePointAgent

    ''' <summary>
    ''' Hands the agent the account it is to work under; the first call a client makes, so its
    ''' answer also shows that the agent listens.
    ''' </summary>
    <OperationContract()>
    Sub UpdateUserNameAndPassword(ByVal userName As String, ByVal password As String, ByVal domain As String)

End Interface
