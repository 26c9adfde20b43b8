using System;
using System.Linq;
using System.Net;
using Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Remoting.RequestManagement
{
    /// <summary>What an address inside a site points at.</summary>
    public enum RemoteObjectType
    {
        Unsupported,
        Web,
        List,
        Folder,
        Document,
        Item
    }

    /// <summary>
    /// Opens the sites the addresses of a data file name, signed in with the given credential, and
    /// counts what each address holds.
    /// </summary>
    public class RemoteContextManager
    {
        private readonly NetworkCredential _credentials;

        public RemoteContextManager(NetworkCredential credentials, string requestParity, SPAuthenticationMode authenticationMode, StsProvider provider, object options)
        {
            _credentials = credentials;
        }

        /// <summary>The folder the manager's logs go to.</summary>
        public string LogFolderPath { get; set; }

        /// <summary>The site the address lies in; its Url is the site's own, so it equals the address only for a site.</summary>
        public ServerObject CreateObject(string url, out string errorMessage, object options)
        {
            errorMessage = string.Empty;
            ClientContext context = new ClientContext(url);
            if (_credentials != null)
                context.Credentials = _credentials;
            Web web = context.Web;
            context.Load(web, w => w.Url, w => w.ServerRelativeUrl);
            string webUrl = string.Empty;
            try
            {
                context.ExecuteQuery();
                webUrl = web.Url;
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
            }
            return new ServerObject(context, web, webUrl);
        }
    }

    /// <summary>Something an address inside a site points at.</summary>
    public abstract class RemoteContext
    {
        protected RemoteContext(ClientContext context)
        {
            Context = context;
        }

        protected ClientContext Context { get; }
    }

    /// <summary>A site: its sub-sites, lists and items counted, and the things inside it found by address.</summary>
    public class ServerObject : RemoteContext
    {
        private readonly Web _web;

        public ServerObject(ClientContext context, Web web, string url) : base(context)
        {
            _web = web;
            Url = url;
        }

        /// <summary>The site's address; empty when the site could not be opened.</summary>
        public string Url { get; }
        public double TotalWebs { get; private set; }
        public double TotalLists { get; private set; }
        public double TotalItems { get; private set; }

        /// <summary>Counts the site and every site below it, their visible lists and those lists' items.</summary>
        public void CalculateRecursive(object parent, string statusMessage, bool includeLists, bool includeItems)
        {
            TotalWebs = TotalLists = TotalItems = 0;
            Count(_web, includeLists, includeItems);
        }

        private void Count(Web web, bool includeLists, bool includeItems)
        {
            WebCollection webs = web.Webs;
            ListCollection lists = web.Lists;
            Context.Load(webs);
            Context.Load(lists, c => c.Include(l => l.Hidden, l => l.ItemCount));
            Context.ExecuteQuery();
            TotalWebs += 1;
            foreach (Microsoft.SharePoint.Client.List list in lists.Where(l => !l.Hidden))
            {
                if (includeLists) TotalLists += 1;
                if (includeItems) TotalItems += list.ItemCount;
            }
            foreach (Web child in webs)
                Count(child, includeLists, includeItems);
        }

        /// <summary>The list, folder, document or item the address inside the site names.</summary>
        public RemoteContext GetRemoteObjectTypeToProcess(string url, out RemoteObjectType type)
        {
            string path = Uri.UnescapeDataString(new Uri(url).AbsolutePath).TrimEnd('/');
            Folder folder = _web.GetFolderByServerRelativeUrl(path);
            Context.Load(folder, f => f.ServerRelativeUrl, f => f.ItemCount);
            if (TryExecute())
            {
                Microsoft.SharePoint.Client.List list = _web.GetList(path);
                Context.Load(list, l => l.ItemCount, l => l.RootFolder);
                if (TryExecute() && string.Equals(list.RootFolder.ServerRelativeUrl.TrimEnd('/'), path, StringComparison.OrdinalIgnoreCase))
                {
                    type = RemoteObjectType.List;
                    return new ServerRemoteList(Context, list.ItemCount);
                }
                type = RemoteObjectType.Folder;
                return new ServerRemoteFolder(Context, folder);
            }
            File file = _web.GetFileByServerRelativeUrl(path);
            Context.Load(file, f => f.ServerRelativeUrl);
            type = TryExecute() ? RemoteObjectType.Document : RemoteObjectType.Item;
            return null;
        }

        private bool TryExecute()
        {
            try
            {
                Context.ExecuteQuery();
                return true;
            }
            catch (ServerException)
            {
                return false;
            }
        }
    }

    /// <summary>A list: its item count.</summary>
    public class ServerRemoteList : RemoteContext
    {
        public ServerRemoteList(ClientContext context, int totalItems) : base(context)
        {
            TotalItems = totalItems;
        }

        public double TotalItems { get; }
    }

    /// <summary>A folder: the files and folders under it counted at every depth.</summary>
    public class ServerRemoteFolder : RemoteContext
    {
        private readonly Folder _folder;

        public ServerRemoteFolder(ClientContext context, Folder folder) : base(context)
        {
            _folder = folder;
        }

        public void CalculateRecursive(object parent, ref int itemCount)
        {
            Count(_folder, ref itemCount);
        }

        private void Count(Folder folder, ref int itemCount)
        {
            FolderCollection folders = folder.Folders;
            FileCollection files = folder.Files;
            Context.Load(folders);
            Context.Load(files);
            Context.ExecuteQuery();
            itemCount += files.Count + folders.Count;
            foreach (Folder child in folders)
                Count(child, ref itemCount);
        }
    }
}
