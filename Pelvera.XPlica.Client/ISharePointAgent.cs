using System.ServiceModel;

namespace Pelvera.XPlica.Client
{
    /// <summary>
    /// The server agent's service contract as its clients (the performance tuner pages) call it:
    /// SOAP over BasicHttpBinding at http://host:port/SPHost.
    /// </summary>
    [ServiceContract]
    public interface ISharePointAgent
    {
        /// <summary>Hands the agent the account it works under; the first call a client makes.</summary>
        [OperationContract]
        void UpdateUserNameAndPassword(string userName, string password, string domain);
    }
}
