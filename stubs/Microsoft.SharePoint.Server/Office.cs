// Stand-in for the server features of the SharePoint farm object model that the web service calls:
// user profiles and audiences (Microsoft.Office.Server.UserProfiles/Audience), document ids and
// document sets (Microsoft.Office.DocumentManagement), the content organizer
// (Microsoft.Office.RecordsManagement.RecordsRepository) and meeting workspaces
// (Microsoft.SharePoint.Meetings). Profiles and audiences live in memory in the farm; the rest in
// the lists of the SharePoint stand-in server's data.
namespace Microsoft.Office.Server.UserProfiles
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Microsoft.SharePoint;
    using Microsoft.SharePoint.Administration;

    [Flags] public enum ProfileSearchFlags { User = 1, Group = 2 }

    public abstract class ProfileBase
    {
        public String DisplayName { get; internal set; }
    }

    /// <summary>A directory group known to the profile service.</summary>
    public sealed class MemberGroup : ProfileBase
    {
        public String SourceReference { get; internal set; }
    }

    /// <summary>The farm's profile store.</summary>
    internal sealed class ProfileStore
    {
        internal readonly List<ProfileBase> Profiles = new List<ProfileBase>();
    }

    public sealed class ProfileSearchManager
    {
        private ProfileSearchManager() { }

        public static ProfileSearchManager GetProfileSearchManager(SPServiceContext serviceContext) { return new ProfileSearchManager(); }

        /// <summary>Profiles of the asked kinds whose display name starts with one of the names.</summary>
        public ProfileBase[] Search(String[] searchPattern, ProfileSearchFlags flags)
        {
            return SPFarm.Local.Services.GetValue<ProfileStore>().Profiles
                .Where(p => (p is MemberGroup ? (flags & ProfileSearchFlags.Group) != 0 : (flags & ProfileSearchFlags.User) != 0)
                            && searchPattern.Any(s => p.DisplayName.StartsWith(s, StringComparison.OrdinalIgnoreCase)))
                .ToArray();
        }
    }
}

namespace Microsoft.Office.Server.Audience
{
    using System;
    using System.Collections.Generic;
    using Microsoft.SharePoint.Administration;

    public sealed class Audience
    {
        internal Audience(String name)
        {
            this.AudienceName = name;
            this.AudienceID = Guid.NewGuid();
        }

        public String AudienceName { get; private set; }
        public Guid AudienceID { get; private set; }
    }

    public sealed class AudienceCollection : List<Audience> { }

    public sealed class AudienceManager
    {
        /// <summary>The farm's global audiences.</summary>
        public AudienceCollection Audiences { get { return SPFarm.Local.Services.GetValue<AudienceCollection>(); } }
    }
}

namespace Microsoft.Office.DocumentManagement
{
    using System;
    using System.Linq;
    using Microsoft.SharePoint;
    using SharePointStandIn;

    public static class DocumentId
    {
        /// <summary>Absolute URLs of the items of the site collection that carry the document id.</summary>
        public static String[] FindUrlsById(SPSite site, String documentId)
        {
            return Store.Walk(site.Data.RootWeb).SelectMany(w => w.Lists).SelectMany(l => l.Items)
                .Where(i => String.Equals(Convert.ToString(i.Value("_dlc_DocId")), documentId, StringComparison.OrdinalIgnoreCase))
                .Select(i => site.Authority + i.FileRef).ToArray();
        }
    }
}

namespace Microsoft.Office.DocumentManagement.DocumentSets
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using Microsoft.SharePoint;

    /// <summary>A folder item made as a document set, with the content type it was made with.</summary>
    public sealed class DocumentSet
    {
        private const String DocumentSetField = "DocumentSetContentTypeId";
        private readonly SPListItem item;

        private DocumentSet(SPListItem item)
        {
            this.item = item;
            this.VersionCollection = new DocumentSetVersionCollection(item);
        }

        public DocumentSetVersionCollection VersionCollection { get; private set; }

        public static DocumentSet Create(SPFolder parentFolder, String name, SPContentTypeId ctid, Hashtable properties, Boolean provisionDefaultContent)
        {
            SPList list = parentFolder.ParentList ?? throw new ArgumentException("The folder is in no list.");
            SPListItem item = list.NewItem(parentFolder.Url, SPFileSystemObjectType.Folder, name);
            item["Title"] = name;
            item[DocumentSetField] = ctid.ToString();
            if (properties != null)
                foreach (DictionaryEntry property in properties)
                    item[Convert.ToString(property.Key)] = property.Value;
            item.Update();
            return new DocumentSet(item);
        }

        public static DocumentSet GetDocumentSet(SPFolder folder)
        {
            SPListItem item = folder.Item;
            return (item != null && item[DocumentSetField] != null) ? new DocumentSet(item) : null;
        }
    }

    public sealed class DocumentSetVersionCollection
    {
        private readonly SPListItem item;

        internal DocumentSetVersionCollection(SPListItem item) { this.item = item; }

        /// <summary>Captures the set's current state as a version.</summary>
        public void Add(Boolean major, String comments)
        {
            this.item["_CheckinComment"] = comments;
            this.item.Update();
        }
    }
}

namespace Microsoft.Office.RecordsManagement.RecordsRepository
{
    using System;
    using Microsoft.SharePoint;

    /// <summary>A web's content organizer: documents go to its drop-off library, where they stay while no rule moves them.</summary>
    public sealed class EcmDocumentRoutingWeb
    {
        private const String DropOffLibraryTitle = "Drop Off Library";
        private readonly SPWeb web;

        public EcmDocumentRoutingWeb(SPWeb web)
        {
            this.web = web;
            this.Router = new EcmDocumentRouter(this);
        }

        public String DropOffZoneUrl
        {
            get
            {
                SPList library = this.web.Lists.TryGetList(DropOffLibraryTitle)
                    ?? throw new InvalidOperationException("The content organizer is not active on this web.");
                return this.web.Url + "/" + library.RootFolderUrl;
            }
        }

        public EcmDocumentRouter Router { get; private set; }
    }

    public sealed class EcmDocumentRouter
    {
        private readonly EcmDocumentRoutingWeb routingWeb;

        internal EcmDocumentRouter(EcmDocumentRoutingWeb routingWeb) { this.routingWeb = routingWeb; }

        /// <summary>With no rules stored, every document ends in the drop-off library.</summary>
        public String GetFinalRoutingDestinationFolderUrl(SPListItem item) { return this.routingWeb.DropOffZoneUrl; }
    }
}

namespace Microsoft.SharePoint.Meetings
{
    using System;
    using Microsoft.SharePoint;

    public sealed class SPMeeting
    {
        private readonly SPWeb workspace;

        private SPMeeting(SPWeb workspace) { this.workspace = workspace; }

        public static SPMeeting GetMeetingInformation(SPWeb web) { return new SPMeeting(web); }

        /// <summary>Links a calendar event to the workspace; returns the workspace URL written into the event.</summary>
        public String LinkWithEvent(SPWeb eventWeb, String strEventListId, Int32 eventItemId, String strEventWorkspaceLinkField, String strEventCancelField)
        {
            SPListItem item = eventWeb.Lists[new Guid(strEventListId)].GetItemById(eventItemId);
            item[strEventWorkspaceLinkField] = this.workspace.Url;
            item[strEventCancelField] = false;
            item.SystemUpdate();
            return this.workspace.Url;
        }
    }
}
