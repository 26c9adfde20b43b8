// Stand-in for the SharePoint farm object model: where its content lives. The sites, webs, lists,
// items, files, versions and users are those the SharePoint stand-in server (stubs/SharePointStandIn)
// keeps: the farm object model takes the server's current data from it at the start of each request
// (the first use of the data in a new HTTP context),
// works on that data with the server's own model, and hands the changed data back to it; file
// contents are read and written in the server's data folder (files/). Settings (environment):
// SPFARM_STANDIN = the stand-in server's address, SPFARM_DATA = its data folder.
namespace Microsoft.SharePoint
{
    using System;
    using System.Net;
    using System.Text;
    using Newtonsoft.Json;
    using SharePointStandIn;

    internal static class FarmData
    {
        private static readonly Object Sync = new Object();
        private static Store store;
        private static String storeFolder;
        private static System.Web.HttpContext refreshedFor;

        /// <summary>The server's data as taken at the start of the current request.</summary>
        internal static Store Store
        {
            get
            {
                System.Web.HttpContext http = System.Web.HttpContext.Current;
                return (store == null || (http != null && http != refreshedFor)) ? Refresh() : store;
            }
        }
        internal static Content Content { get { return new Content(Store); } }

        private static String Server
        {
            get
            {
                return (Environment.GetEnvironmentVariable("SPFARM_STANDIN") ?? throw new InvalidOperationException("SPFARM_STANDIN names no SharePoint stand-in server.")).TrimEnd('/');
            }
        }

        /// <summary>Takes the stand-in server's current data.</summary>
        internal static Store Refresh()
        {
            lock (Sync)
            {
                String json = Call(client => client.DownloadString(Server + "/_standin/data"));
                String folder = Environment.GetEnvironmentVariable("SPFARM_DATA") ?? throw new InvalidOperationException("SPFARM_DATA names no data folder.");
                if (store == null || storeFolder != folder)
                {
                    store = new Store(folder);
                    storeFolder = folder;
                }
                JsonConvert.PopulateObject(json, store.Farm, new JsonSerializerSettings { ObjectCreationHandling = ObjectCreationHandling.Replace });
                refreshedFor = System.Web.HttpContext.Current;
                return store;
            }
        }

        /// <summary>Hands the changed data back to the stand-in server.</summary>
        internal static void Save()
        {
            lock (Sync)
            {
                String json = JsonConvert.SerializeObject(Store.Farm);
                Call(client => client.UploadString(Server + "/_standin/seed", "POST", json));
            }
        }

        /// <summary>Calls the stand-in server outside the request's context, whose configuration the web client would read.</summary>
        private static String Call(Func<WebClient, String> call)
        {
            System.Web.HttpContext http = System.Web.HttpContext.Current;
            System.Web.HttpContext.Current = null;
            try
            {
                using (var client = new WebClient { Encoding = Encoding.UTF8 })
                    return call(client);
            }
            finally
            {
                System.Web.HttpContext.Current = http;
            }
        }
    }
}
