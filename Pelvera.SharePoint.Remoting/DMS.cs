using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using Microsoft.SharePoint.Client;
using Client = Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Remoting.RequestManagement
{
    /// <summary>
    /// Opens sites signed in with one credential, for the planner's content inventory.
    /// </summary>
    public class RequestManagement
    {
        private readonly ICredentials _credentials;

        public RequestManagement(ICredentials credentials, string requestParity, SPAuthenticationMode authenticationMode, StsProvider provider)
        {
            _credentials = credentials;
        }

        /// <summary>The credential the sites are opened with.</summary>
        public ICredentials Credentials => _credentials;

        /// <summary>
        /// The site the address lies in, opened; the provider name stays as it is, as the site names none of its own.
        /// </summary>
        public DMS GetDMSInstance(string url, ref string customSTSProviderName)
        {
            Client.ClientContext context = new Client.ClientContext(url);
            if (_credentials != null)
                context.Credentials = _credentials;
            Client.Web web = context.Web;
            context.Load(web, w => w.Url, w => w.Title, w => w.Id);
            context.ExecuteQuery();
            return new DMS(this, context, web);
        }
    }

    /// <summary>A site: its lists, its sub-sites and its user information list.</summary>
    public class DMS
    {
        private readonly Client.ClientContext _context;
        private readonly Client.Web _web;

        internal DMS(RequestManagement manager, Client.ClientContext context, Client.Web web)
        {
            RequestManager = manager;
            _context = context;
            _web = web;
        }

        /// <summary>The manager that opened the site.</summary>
        public RequestManagement RequestManager { get; }

        public string GetWebUrl() => _web.Url;

        public string GetWebName() => _web.Title;

        public Guid GetWebId() => _web.Id;

        /// <summary>The site's lists, hidden ones left out.</summary>
        public DMSListCollection Lists
        {
            get
            {
                Client.ListCollection lists = _web.Lists;
                _context.Load(lists, c => c.Include(l => l.Title, l => l.Hidden, l => l.ItemCount));
                _context.ExecuteQuery();
                return new DMSListCollection(_context, _web, lists.Where(l => !l.Hidden).Select(l => new List(l)).ToList());
            }
        }

        /// <summary>The sites directly below this one.</summary>
        public IEnumerable<DMS> Webs
        {
            get
            {
                Client.WebCollection webs = _web.Webs;
                _context.Load(webs, c => c.Include(w => w.Url, w => w.Title, w => w.Id));
                _context.ExecuteQuery();
                return webs.Select(w => new DMS(RequestManager, _context, w)).ToList();
            }
        }

        public List GetListByName(string name) => Lists.GetByTitle(name);

        /// <summary>The title of the site's user information list, which holds the users given access.</summary>
        public string GetListTitle()
        {
            Client.List list = _web.SiteUserInfoList;
            _context.Load(list, l => l.Title);
            _context.ExecuteQuery();
            return list.Title;
        }
    }

    /// <summary>A site's lists.</summary>
    public class DMSListCollection : IEnumerable<List>
    {
        private readonly Client.ClientContext _context;
        private readonly Client.Web _web;
        private readonly IList<List> _lists;

        internal DMSListCollection(Client.ClientContext context, Client.Web web, IList<List> lists)
        {
            _context = context;
            _web = web;
            _lists = lists;
        }

        /// <summary>The list of that title; throws when the site holds none.</summary>
        public List GetByTitle(string title)
        {
            List found = _lists.FirstOrDefault(l => string.Equals(l.Title, title, StringComparison.OrdinalIgnoreCase));
            if (found != null)
                return found;
            Client.List list = _web.Lists.GetByTitle(title);
            _context.Load(list, l => l.Title, l => l.ItemCount);
            _context.ExecuteQuery();
            return new List(list);
        }

        public IEnumerator<List> GetEnumerator() => _lists.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>A list: its title and item count.</summary>
    public class List : IDisposable
    {
        private readonly Client.List _list;

        internal List(Client.List list)
        {
            _list = list;
        }

        public string Title => _list.Title;

        public int GetItemCount() => _list.ItemCount;

        public void Dispose()
        {
        }
    }
}
