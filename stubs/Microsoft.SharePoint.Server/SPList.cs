// Stand-in for the SharePoint farm object model: lists, fields, list items with their versions,
// moderation and attachments, files and folders (Microsoft.SharePoint SPList, SPListItem, SPFile …).
// Items keep committed values and one snapshot per version; a handle holds its changes until an
// Update, SystemUpdate or UpdateOverwriteVersion commits them.
namespace Microsoft.SharePoint
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Linq;
    using System.Text;
    using System.Text.RegularExpressions;

    public enum SPModerationStatusType { Approved, Denied, Pending, Draft, Scheduled }
    public enum SPListTemplateType { GenericList = 100, DocumentLibrary = 101, DiscussionBoard = 108 }
    public enum SPFieldType { Text = 2, DateTime = 4, Lookup = 7, User = 20 }
    public enum SPFileSystemObjectType { Invalid = -1, File = 0, Folder = 1 }
    public enum SPCheckinType { MinorCheckIn, MajorCheckIn, OverwriteCheckIn }

    public static class SPBuiltInFieldId
    {
        public static readonly Guid ID = new Guid("b3a7f0c2-5d1e-4c8a-9e61-0a1d2c3b4e01");
        internal static readonly Guid Title = new Guid("b3a7f0c2-5d1e-4c8a-9e61-0a1d2c3b4e02");
        internal static readonly Guid Created = new Guid("b3a7f0c2-5d1e-4c8a-9e61-0a1d2c3b4e03");
        internal static readonly Guid Modified = new Guid("b3a7f0c2-5d1e-4c8a-9e61-0a1d2c3b4e04");
        internal static readonly Guid Author = new Guid("b3a7f0c2-5d1e-4c8a-9e61-0a1d2c3b4e05");
        internal static readonly Guid Editor = new Guid("b3a7f0c2-5d1e-4c8a-9e61-0a1d2c3b4e06");
    }

    public sealed class SPListCollection : IEnumerable
    {
        private readonly SPWeb web;
        private readonly List<SPList> lists = new List<SPList>();

        internal SPListCollection(SPWeb web) { this.web = web; }

        public SPList this[Guid id]
        {
            get { return this.lists.FirstOrDefault(l => l.ID == id) ?? throw new SPException("List does not exist."); }
        }

        public SPList this[String title]
        {
            get { return this.TryGetList(title) ?? throw new ArgumentException("List '" + title + "' does not exist."); }
        }

        public SPList TryGetList(String listTitle)
        {
            return this.lists.FirstOrDefault(l => String.Equals(l.Title, listTitle, StringComparison.OrdinalIgnoreCase));
        }

        public Guid Add(String title, String description, SPListTemplateType templateType)
        {
            if (this.TryGetList(title) != null)
                throw new SPException("A list named '" + title + "' already exists.");
            var list = new SPList(this.web, title, templateType);
            this.lists.Add(list);
            return list.ID;
        }

        public IEnumerator GetEnumerator() { return this.lists.ToArray().GetEnumerator(); }
    }

    /// <summary>The stored state of one item (or file, or folder).</summary>
    internal sealed class ItemRecord
    {
        internal Int32 Id;
        internal String Url;
        internal SPFileSystemObjectType Type;
        internal Dictionary<String, Object> Values = new Dictionary<String, Object>(StringComparer.OrdinalIgnoreCase);
        internal readonly List<KeyValuePair<String, Dictionary<String, Object>>> Versions = new List<KeyValuePair<String, Dictionary<String, Object>>>();
        internal readonly Dictionary<String, Byte[]> Attachments = new Dictionary<String, Byte[]>(StringComparer.OrdinalIgnoreCase);
        internal Byte[] Content;
        internal String CheckedOutBy;
    }

    public sealed class SPList
    {
        private readonly List<ItemRecord> records = new List<ItemRecord>();
        private Int32 lastId;

        internal SPList(SPWeb web, String title, SPListTemplateType template)
        {
            this.ParentWeb = web;
            this.ID = Guid.NewGuid();
            this.Title = title;
            this.BaseTemplate = template;
            this.RootFolderUrl = template == SPListTemplateType.DocumentLibrary ? title : "Lists/" + title;
            this.Fields = new SPFieldCollection(this);
        }

        public Guid ID { get; private set; }
        public String Title { get; set; }
        internal SPWeb ParentWeb { get; private set; }
        public SPListTemplateType BaseTemplate { get; private set; }
        public Boolean EnableModeration { get; set; }
        public Boolean EnableVersioning { get; set; }
        public Boolean EnableMinorVersions { get; set; }
        public SPFieldCollection Fields { get; private set; }
        public SPListItemCollection Items { get { return new SPListItemCollection(this, this.records.ToList()); } }
        internal String RootFolderUrl { get; private set; }
        internal IEnumerable<ItemRecord> Records { get { return this.records; } }

        public void Update() { }

        public SPListItem AddItem(String folderUrl, SPFileSystemObjectType underlyingObjectType)
        {
            return this.NewItem(folderUrl, underlyingObjectType, null);
        }

        public SPListItem GetItemById(Int32 id)
        {
            ItemRecord record = this.records.FirstOrDefault(r => r.Id == id);
            if (record == null)
                throw new ArgumentException("Item does not exist. It may have been deleted by another user.");
            return new SPListItem(this, record);
        }

        public SPListItemCollection GetItems(SPQuery query)
        {
            IEnumerable<ItemRecord> found = this.records;
            if (query != null && query.MeetingInstanceId >= 0)
                found = found.Where(r => r.Values.TryGetValue("InstanceID", out Object v) && Convert.ToInt32(v) == query.MeetingInstanceId);
            return new SPListItemCollection(this, found.ToList());
        }

        /// <summary>A new item, not stored until it is updated; a file takes its name, an item its id.</summary>
        internal SPListItem NewItem(String folderUrl, SPFileSystemObjectType type, String leafName)
        {
            String folder = String.IsNullOrEmpty(folderUrl) ? this.RootFolderUrl : this.ParentWeb.ToWebRelative(folderUrl);
            var record = new ItemRecord { Id = ++this.lastId, Type = type };
            record.Url = folder + "/" + (leafName ?? record.Id + "_.000");
            var item = new SPListItem(this, record);
            item[SPBuiltInFieldId.ID] = record.Id;
            return item;
        }

        internal SPListItem FindByUrl(String webRelativeUrl)
        {
            ItemRecord record = this.records.FirstOrDefault(r => String.Equals(r.Url, webRelativeUrl, StringComparison.OrdinalIgnoreCase));
            return record == null ? null : new SPListItem(this, record);
        }

        internal void Store(ItemRecord record)
        {
            if (!this.records.Contains(record))
                this.records.Add(record);
        }

        internal void Remove(ItemRecord record) { this.records.Remove(record); }
    }

    public class SPField
    {
        internal SPField(SPList list, Guid id, String internalName, SPFieldType type)
        {
            this.ParentList = list;
            this.Id = id;
            this.InternalName = internalName;
            this.Type = type;
        }

        internal SPList ParentList { get; private set; }
        public Guid Id { get; private set; }
        public String InternalName { get; private set; }
        public SPFieldType Type { get; private set; }
        public Boolean ReadOnlyField { get; set; }

        public virtual Object GetFieldValue(String value) { return value; }
    }

    public class SPFieldUser : SPField
    {
        internal SPFieldUser(SPList list, Guid id, String internalName) : base(list, id, internalName, SPFieldType.User) { }

        public override Object GetFieldValue(String value) { return new SPFieldUserValue(this.ParentList.ParentWeb, value); }
    }

    public class SPFieldUserValue
    {
        private readonly Int32 lookupId;
        private readonly SPWeb web;

        /// <summary>Reads a "id;#name" user value.</summary>
        public SPFieldUserValue(SPWeb web, String fieldValue)
        {
            this.web = web;
            Int32 separator = fieldValue.IndexOf(";#", StringComparison.Ordinal);
            this.lookupId = Int32.Parse(separator < 0 ? fieldValue : fieldValue.Substring(0, separator));
        }

        public SPUser User { get { return this.web.AllUsers.GetByID(this.lookupId); } }
    }

    public sealed class SPFieldCollection : IEnumerable
    {
        private readonly List<SPField> fields = new List<SPField>();

        internal SPFieldCollection(SPList list)
        {
            this.fields.Add(new SPField(list, SPBuiltInFieldId.ID, "ID", SPFieldType.Lookup) { ReadOnlyField = true });
            this.fields.Add(new SPField(list, SPBuiltInFieldId.Title, "Title", SPFieldType.Text));
            this.fields.Add(new SPField(list, SPBuiltInFieldId.Created, "Created", SPFieldType.DateTime) { ReadOnlyField = true });
            this.fields.Add(new SPField(list, SPBuiltInFieldId.Modified, "Modified", SPFieldType.DateTime) { ReadOnlyField = true });
            this.fields.Add(new SPFieldUser(list, SPBuiltInFieldId.Author, "Author") { ReadOnlyField = true });
            this.fields.Add(new SPFieldUser(list, SPBuiltInFieldId.Editor, "Editor") { ReadOnlyField = true });
        }

        public SPField this[Guid id]
        {
            get { return this.fields.FirstOrDefault(f => f.Id == id) ?? throw new ArgumentException("Field does not exist."); }
        }

        public SPField GetFieldByInternalName(String strName)
        {
            return this.fields.FirstOrDefault(f => String.Equals(f.InternalName, strName, StringComparison.Ordinal))
                ?? throw new ArgumentException("Field '" + strName + "' does not exist.");
        }

        internal void Add(SPField field) { this.fields.Add(field); }

        public IEnumerator GetEnumerator() { return this.fields.ToArray().GetEnumerator(); }
    }

    public sealed class SPListItem
    {
        private readonly ItemRecord record;
        private readonly Dictionary<String, Object> changes = new Dictionary<String, Object>(StringComparer.OrdinalIgnoreCase);

        internal SPListItem(SPList list, ItemRecord record)
        {
            this.ParentList = list;
            this.record = record;
        }

        public SPList ParentList { get; private set; }
        internal Int32 ID { get { return this.record.Id; } }
        public String Url { get { return this.record.Url; } }
        internal ItemRecord Record { get { return this.record; } }
        public SPAttachmentCollection Attachments { get { return new SPAttachmentCollection(this.record); } }

        public SPModerationInformation ModerationInformation
        {
            get { return this.ParentList.EnableModeration ? new SPModerationInformation(this) : null; }
        }

        public IEnumerable<SPListItemVersion> Versions
        {
            get
            {
                return this.record.Versions.AsEnumerable().Reverse()
                    .Select(v => new SPListItemVersion(this.ParentList, v.Key, v.Value)).ToArray();
            }
        }

        /// <summary>A field's value by internal name; a user is kept as "id;#name".</summary>
        public Object this[String fieldName]
        {
            get
            {
                if (this.changes.TryGetValue(fieldName, out Object value) || this.record.Values.TryGetValue(fieldName, out value))
                    return value;
                return null;
            }
            set { this.changes[fieldName] = value is SPUser ? value.ToString() : value; }
        }

        public Object this[Guid fieldId]
        {
            get { return this[this.ParentList.Fields[fieldId].InternalName]; }
            set { this[this.ParentList.Fields[fieldId].InternalName] = value; }
        }

        /// <summary>Saves the changes as a new version, stamped with now and the current user unless they were set.</summary>
        public void Update() { this.Commit(true, this.ParentList.EnableVersioning || this.record.Versions.Count == 0); }

        /// <summary>Saves the changes into the current version, stamped like Update.</summary>
        public void UpdateOverwriteVersion() { this.Commit(true, this.record.Versions.Count == 0); }

        /// <summary>Saves the changes into the current version without touching Modified or Editor.</summary>
        public void SystemUpdate() { this.Commit(false, this.record.Versions.Count == 0); }

        private void Commit(Boolean stamp, Boolean newVersion)
        {
            Boolean isNew = this.record.Versions.Count == 0;
            if (stamp || isNew)
            {
                DateTime now = this.ParentList.ParentWeb.RegionalSettings.TimeZone.UTCToLocalTime(DateTime.UtcNow);
                String user = this.ParentList.ParentWeb.CurrentUser.ToString();
                if (isNew && !this.changes.ContainsKey("Created")) this.changes["Created"] = now;
                if (isNew && !this.changes.ContainsKey("Author")) this.changes["Author"] = user;
                if (!this.changes.ContainsKey("Modified")) this.changes["Modified"] = now;
                if (!this.changes.ContainsKey("Editor")) this.changes["Editor"] = user;
            }
            foreach (var change in this.changes)
                this.record.Values[change.Key] = change.Value;
            this.changes.Clear();
            var snapshot = new Dictionary<String, Object>(this.record.Values, StringComparer.OrdinalIgnoreCase);
            if (newVersion)
                this.record.Versions.Add(new KeyValuePair<String, Dictionary<String, Object>>((this.record.Versions.Count + 1) + ".0", snapshot));
            else
                this.record.Versions[this.record.Versions.Count - 1] = new KeyValuePair<String, Dictionary<String, Object>>(this.record.Versions[this.record.Versions.Count - 1].Key, snapshot);
            this.ParentList.Store(this.record);
        }
    }

    public sealed class SPListItemCollection : IEnumerable
    {
        private readonly SPList list;
        private readonly List<ItemRecord> records;

        internal SPListItemCollection(SPList list, List<ItemRecord> records)
        {
            this.list = list;
            this.records = records;
        }

        public Int32 Count { get { return this.records.Count; } }

        public SPListItem this[Int32 index] { get { return new SPListItem(this.list, this.records[index]); } }

        public SPListItem Add(String folderUrl, SPFileSystemObjectType underlyingObjectType)
        {
            return this.list.NewItem(folderUrl, underlyingObjectType, null);
        }

        /// <summary>Deletes the item at the index from the list.</summary>
        public void Delete(Int32 index)
        {
            this.list.Remove(this.records[index]);
            this.records.RemoveAt(index);
        }

        public IEnumerator GetEnumerator() { return this.records.Select(r => new SPListItem(this.list, r)).ToArray().GetEnumerator(); }
    }

    public sealed class SPListItemVersion
    {
        private readonly Dictionary<String, Object> values;

        internal SPListItemVersion(SPList list, String label, Dictionary<String, Object> values)
        {
            this.Fields = list.Fields;
            this.VersionLabel = label;
            this.values = values;
        }

        public SPFieldCollection Fields { get; private set; }
        public String VersionLabel { get; private set; }

        public Object this[String fieldName]
        {
            get { return this.values.TryGetValue(fieldName, out Object value) ? value : null; }
        }
    }

    public sealed class SPModerationInformation
    {
        private readonly SPListItem item;

        internal SPModerationInformation(SPListItem item) { this.item = item; }

        public String Comment
        {
            get { return this.item["_ModerationComments"] as String; }
            set { this.item["_ModerationComments"] = value; }
        }

        public SPModerationStatusType Status
        {
            get { Object value = this.item["_ModerationStatus"]; return value == null ? SPModerationStatusType.Pending : (SPModerationStatusType)value; }
            set { this.item["_ModerationStatus"] = value; }
        }
    }

    public sealed class SPAttachmentCollection
    {
        private readonly ItemRecord record;

        internal SPAttachmentCollection(ItemRecord record) { this.record = record; }

        public void Add(String leafName, Byte[] data) { this.record.Attachments.Add(leafName, data); }

        public void Delete(String leafName)
        {
            if (!this.record.Attachments.Remove(leafName))
                throw new ArgumentException("No attachment named '" + leafName + "'.");
        }
    }

    public sealed class SPQuery
    {
        public SPQuery() { this.MeetingInstanceId = -1; }

        /// <summary>The meeting instance whose items the query returns; negative for all.</summary>
        public Int32 MeetingInstanceId { get; set; }
    }

    public sealed class SPContentTypeId
    {
        public SPContentTypeId(String id) { this.Value = id; }

        internal String Value { get; private set; }

        public override String ToString() { return this.Value; }
    }

    public sealed class SPFileCollection
    {
        private readonly SPWeb web;

        internal SPFileCollection(SPWeb web) { this.web = web; }

        /// <summary>Stores a file in the library its URL names, with the given authors and times (UTC).</summary>
        public SPFile Add(String urlOfFile, Byte[] file, SPUser createdBy, SPUser modifiedBy, DateTime timeCreated, DateTime timeLastModified)
        {
            String path = this.web.ToWebRelative(urlOfFile);
            SPList library = this.web.Lists.Cast<SPList>().FirstOrDefault(l => path.StartsWith(l.RootFolderUrl + "/", StringComparison.OrdinalIgnoreCase));
            if (library == null)
                throw new SPException("No document library holds " + urlOfFile);
            SPListItem item = library.FindByUrl(path);
            if (item == null)
            {
                Int32 slash = path.LastIndexOf('/');
                item = library.NewItem(path.Substring(0, slash), SPFileSystemObjectType.File, path.Substring(slash + 1));
            }
            SPTimeZone zone = this.web.RegionalSettings.TimeZone;
            item["Author"] = createdBy;
            item["Editor"] = modifiedBy;
            item["Created"] = zone.UTCToLocalTime(timeCreated);
            item["Modified"] = zone.UTCToLocalTime(timeLastModified);
            item.Record.Content = file;
            item.Update();
            return new SPFile(this.web, path);
        }
    }

    public sealed class SPFile
    {
        private readonly String path;

        internal SPFile(SPWeb web, String webRelativePath)
        {
            this.Web = web;
            this.path = webRelativePath;
        }

        public enum SPCheckOutType { Online, Offline, None }

        public SPWeb Web { get; private set; }
        public SPListItem Item { get { return this.Web.GetListItem(this.path); } }
        public SPCheckOutType CheckOutType { get { return this.Item.Record.CheckedOutBy == null ? SPCheckOutType.None : SPCheckOutType.Online; } }

        /// <summary>Links in the file's text (href and src attributes).</summary>
        public IEnumerable<SPLink> ForwardLinks
        {
            get
            {
                Byte[] content = this.Item.Record.Content ?? new Byte[0];
                return Regex.Matches(Encoding.UTF8.GetString(content), "(?:href|src)\\s*=\\s*[\"']([^\"']+)[\"']", RegexOptions.IgnoreCase)
                    .Cast<Match>().Select(m => new SPLink(m.Groups[1].Value)).ToArray();
            }
        }

        public void CheckIn(String comment, SPCheckinType checkinType)
        {
            SPListItem item = this.Item;
            if (item.Record.CheckedOutBy == null)
                throw new SPException("The file is not checked out.");
            item.Record.CheckedOutBy = null;
            item["_CheckinComment"] = comment;
            if (checkinType == SPCheckinType.OverwriteCheckIn)
                item.UpdateOverwriteVersion();
            else
                item.Update();
        }

        public void ReplaceLink(String oldUrl, String newUrl)
        {
            ItemRecord record = this.Item.Record;
            String text = Encoding.UTF8.GetString(record.Content ?? new Byte[0]);
            record.Content = Encoding.UTF8.GetBytes(Regex.Replace(text, "((?:href|src)\\s*=\\s*[\"'])" + Regex.Escape(oldUrl) + "([\"'])", "${1}" + newUrl.Replace("$", "$$") + "$2", RegexOptions.IgnoreCase));
        }
    }

    public sealed class SPLink
    {
        internal SPLink(String url) { this.ServerRelativeUrl = url; }

        public String ServerRelativeUrl { get; private set; }
    }

    public sealed class SPFolder
    {
        private readonly SPWeb web;

        internal SPFolder(SPWeb web, String webRelativePath)
        {
            this.web = web;
            this.Url = webRelativePath;
        }

        public String Url { get; private set; }

        /// <summary>The folder's item; null for a list's root folder.</summary>
        public SPListItem Item
        {
            get
            {
                foreach (SPList list in this.web.Lists)
                {
                    if (String.Equals(list.RootFolderUrl, this.Url, StringComparison.OrdinalIgnoreCase))
                        return null;
                    SPListItem item = list.FindByUrl(this.Url);
                    if (item != null)
                        return item;
                }
                throw new System.IO.FileNotFoundException("No folder at " + this.Url);
            }
        }

        internal SPList ParentList
        {
            get
            {
                return this.web.Lists.Cast<SPList>().FirstOrDefault(l => String.Equals(l.RootFolderUrl, this.Url, StringComparison.OrdinalIgnoreCase)
                    || this.Url.StartsWith(l.RootFolderUrl + "/", StringComparison.OrdinalIgnoreCase));
            }
        }

        internal SPWeb ParentWeb { get { return this.web; } }
    }

    public class SPBusinessDataField : SPField
    {
        internal SPBusinessDataField(SPList list, String internalName, String systemInstanceName, String entityName)
            : base(list, Guid.NewGuid(), internalName, SPFieldType.Text)
        {
            this.SystemInstanceName = systemInstanceName;
            this.EntityName = entityName;
        }

        public String SystemInstanceName { get; private set; }
        public String EntityName { get; private set; }
    }
}
