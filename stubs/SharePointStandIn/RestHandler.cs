namespace SharePointStandIn
{
    internal sealed class RestHandler
    {
        public RestHandler(StandInServer server, Request req, string webPath) { }
        public void Run(string rest) { }
        public void RunListData(string rest) { }
    }
    internal sealed class SoapHandler
    {
        public SoapHandler(StandInServer server, Request req, string webPath, string service) { }
        public void Run() { }
    }
}
