// Stand-in for the client object model's ratings and likes (Microsoft.Office.Server.ReputationModel.Reputation).
// Each call is queued on the context like the stand-in's other calls, on the root object "Reputation", and is
// sent to the SharePoint stand-in server by the next ExecuteQuery.
using Microsoft.SharePoint.Client;

namespace Microsoft.Office.Server.ReputationModel
{
    public static class Reputation
    {
        public static void SetLike(ClientRuntimeContext context, string listID, int itemID, bool like)
            => Root(context).Invoke("SetLike", listID, itemID, like);

        public static void SetRating(ClientRuntimeContext context, string listID, int itemID, int rating)
            => Root(context).Invoke("SetRating", listID, itemID, rating);

        private static ClientObject Root(ClientRuntimeContext context) => ClientObject.Make<ClientObject>(context, null, "Reputation");
    }
}
