// Stand-in for the WS-Trust February 2005 issue contract of Windows Identity Foundation's
// Microsoft.IdentityModel assembly, which no package serves. Only the members the planner's
// client calls; the request and serializer types come from System.IdentityModel.
using System;
using System.ServiceModel;
using System.ServiceModel.Channels;

namespace Microsoft.IdentityModel.Protocols.WSTrust
{
    [ServiceContract(Namespace = "http://schemas.xmlsoap.org/ws/2005/02/trust")]
    public interface IWSTrustFeb2005Contract
    {
        [OperationContract(AsyncPattern = true, Action = "http://schemas.xmlsoap.org/ws/2005/02/trust/RST/Issue", ReplyAction = "http://schemas.xmlsoap.org/ws/2005/02/trust/RSTR/Issue")]
        IAsyncResult BeginIssue(Message request, AsyncCallback callback, object state);

        Message EndIssue(IAsyncResult asyncResult);
    }
}
