using Microsoft.SharePoint.Client;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>What a folder's read brings with it: none of its children.</summary>
    public enum SPFolderFillOption
    {
        None
    }

    /// <summary>A folder of the target site, by its server-relative address, under which folders are created.</summary>
    public sealed class SPFolderInfo
    {
        private readonly SPOnlineClaimsContext _context;
        private string _serverRelativeUrl;

        public SPFolderInfo(SPOnlineClaimsContext context, string serverRelativeUrl)
        {
            _context = context;
            _serverRelativeUrl = serverRelativeUrl;
        }

        /// <summary>The folder is read from the site; a folder the site lacks throws.</summary>
        public void Fill(SPFolderFillOption option)
        {
            using (ClientContext ctx = _context.CreateClientContext())
            {
                Folder folder = ctx.Web.GetFolderByServerRelativeUrl(_serverRelativeUrl);
                ctx.Load(folder, f => f.ServerRelativeUrl);
                ctx.ExecuteQuery();
                _serverRelativeUrl = folder.ServerRelativeUrl;
            }
        }

        public void CreateFolder(string name)
        {
            using (ClientContext ctx = _context.CreateClientContext())
            {
                ctx.Web.GetFolderByServerRelativeUrl(_serverRelativeUrl).Folders.Add(_serverRelativeUrl.TrimEnd('/') + "/" + name);
                ctx.ExecuteQuery();
            }
        }
    }
}
