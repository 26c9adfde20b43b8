// Stand-in for the SharePoint farm object model: lists, fields, list items with their versions,
// moderation and attachments, files and folders (Microsoft.SharePoint SPList, SPListItem, SPFile …)
// over the SharePoint stand-in server's lists and items (FarmData.cs). A handle holds its changes
// until an Update, SystemUpdate or UpdateOverwriteVersion commits them and hands the data back.
namespace Microsoft.SharePoint
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Linq;
    using System.Text;
    using System.Text.RegularExpressions;
    using System.Xml.Linq;
    using SharePointStandIn;

    public enum SPModerationStatusType { Approved, Denied, Pending, Draft, Scheduled }
    public enum SPListTemplateType { GenericList = 100, DocumentLibrary = 101, DiscussionBoard = 108 }
    public enum SPFieldType { Text = 2, DateTime = 4, Lookup = 7, User = 20 }
    public enum SPFileSystemObjectType { Invalid = -1, File = 0, Folder = 1 }
    public enum SPCheckinType { MinorCheckIn, MajorCheckIn, OverwriteCheckIn }

    public static class SPBuiltInFieldId
    {
        public static readonly Guid ID = new Guid("1d22ea11-1e32-424e-89ab-9fedbadb6ce1");
    }

    public sealed class SPListCollection : IEnumerable
    {
        private readonly SPWeb web;

        internal SPListCollection(SPWeb web) { this.web = web; }

        public SPList this[Guid id]
        {
            get { return this.Wrap(this.web.Data.Lists.FirstOrDefault(l => l.Id == id)) ?? throw new SPException("List does not exist."); }
        }

        public SPList this[String title]
        {
            get { return this.TryGetList(title) ?? throw new ArgumentException("List '" + title + "' does not exist."); }
        }

        public SPList TryGetList(String listTitle)
        {
            return this.Wrap(this.web.Data.Lists.FirstOrDefault(l => String.Equals(l.Title, listTitle, StringComparison.OrdinalIgnoreCase)));
        }

        public Guid Add(String title, String description, SPListTemplateType templateType)
        {
            if (this.TryGetList(title) != null)
                throw new SPException("A list named '" + title + "' already exists.");
            ListData list = FarmData.Store.AddList(this.web.Data, title, null, (Int32)templateType);
            list.Description = description;
            FarmData.Save();
            return list.Id;
        }

        private SPList Wrap(ListData list) { return list == null ? null : new SPList(this.web, list); }

        public IEnumerator GetEnumerator() { return this.web.Data.Lists.Select(l => new SPList(this.web, l)).ToArray().GetEnumerator(); }
    }

    public sealed class SPList
    {
        internal readonly ListData Data;

        internal SPList(SPWeb web, ListData data)
        {
            this.ParentWeb = web;
            this.Data = data;
        }

        public Guid ID { get { return this.Data.Id; } }
        public String Title { get { return this.Data.Title; } set { this.Data.Title = value; } }
        internal SPWeb ParentWeb { get; private set; }
        public SPListTemplateType BaseTemplate { get { return (SPListTemplateType)this.Data.BaseTemplate; } }
        public Boolean EnableModeration { get { return this.Data.EnableModeration; } set { this.Data.EnableModeration = value; } }
        public Boolean EnableVersioning { get { return this.Data.EnableVersioning; } set { this.Data.EnableVersioning = value; } }
        public Boolean EnableMinorVersions { get { return this.Data.EnableMinorVersions; } set { this.Data.EnableMinorVersions = value; } }
        public SPFieldCollection Fields { get { return new SPFieldCollection(this); } }
        public SPListItemCollection Items { get { return new SPListItemCollection(this, this.Data.Items.ToList()); } }
        /// <summary>The list's folder, relative to its web.</summary>
        internal String RootFolderUrl { get { return this.ParentWeb.ToWebRelative(this.Data.RootFolderUrl); } }

        public void Update() { FarmData.Save(); }

        public SPListItem AddItem(String folderUrl, SPFileSystemObjectType underlyingObjectType)
        {
            return this.NewItem(folderUrl, underlyingObjectType, null);
        }

        public SPListItem GetItemById(Int32 id)
        {
            ItemData item = this.Data.Items.FirstOrDefault(r => r.Id == id);
            if (item == null)
                throw new ArgumentException("Item does not exist. It may have been deleted by another user.");
            return new SPListItem(this, item);
        }

        public SPListItemCollection GetItems(SPQuery query)
        {
            IEnumerable<ItemData> found = this.Data.Items;
            if (query != null && query.MeetingInstanceId >= 0)
                found = found.Where(r => r.Value("InstanceID") != null && Convert.ToInt32(r.Value("InstanceID")) == query.MeetingInstanceId);
            return new SPListItemCollection(this, found.ToList());
        }

        /// <summary>A new item, not stored until it is updated; a file or folder takes its name, an item its id.</summary>
        internal SPListItem NewItem(String folderUrl, SPFileSystemObjectType type, String leafName)
        {
            var item = new ItemData();
            item.Values["FileDirRef"] = String.IsNullOrEmpty(folderUrl) ? this.Data.RootFolderUrl : this.ParentWeb.ToServerRelative(folderUrl);
            item.Values["FSObjType"] = type == SPFileSystemObjectType.Folder ? 1 : 0;
            if (leafName != null)
                item.Values["FileLeafRef"] = leafName;
            return new SPListItem(this, item);
        }
    }

    public class SPField
    {
        internal SPField(SPList list, FieldData data)
        {
            this.ParentList = list;
            this.Data = data;
        }

        internal SPList ParentList { get; private set; }
        internal FieldData Data { get; private set; }
        public Guid Id { get { return this.Data.Id; } }
        public String InternalName { get { return this.Data.InternalName; } }
        public SPFieldType Type { get { return (SPFieldType)this.Data.Kind(); } }
        public Boolean ReadOnlyField { get { return this.Data.ReadOnlyField; } set { this.Data.ReadOnlyField = value; } }

        public virtual Object GetFieldValue(String value) { return value; }
    }

    public class SPFieldUser : SPField
    {
        internal SPFieldUser(SPList list, FieldData data) : base(list, data) { }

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

    /// <summary>The list's fields; a field's type picks its class.</summary>
    public sealed class SPFieldCollection : IEnumerable
    {
        private readonly List<SPField> fields;

        internal SPFieldCollection(SPList list)
        {
            this.fields = list.Data.Fields.Select(f => Make(list, f)).ToList();
        }

        private static SPField Make(SPList list, FieldData f)
        {
            if (f.Kind() == (Int32)SPFieldType.User)
                return new SPFieldUser(list, f);
            if (f.TypeAsString == "BusinessData")
                return new SPBusinessDataField(list, f);
            if (f.TypeAsString.StartsWith("TaxonomyFieldType", StringComparison.Ordinal))
                return new Microsoft.SharePoint.Taxonomy.TaxonomyField(list, f);
            return new SPField(list, f);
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

        public IEnumerator GetEnumerator() { return this.fields.ToArray().GetEnumerator(); }
    }

    public sealed class SPListItem
    {
        private readonly Dictionary<String, Object> changes = new Dictionary<String, Object>(StringComparer.OrdinalIgnoreCase);

        internal SPListItem(SPList list, ItemData data)
        {
            this.ParentList = list;
            this.Data = data;
        }

        public SPList ParentList { get; private set; }
        internal ItemData Data { get; private set; }
        internal Int32 ID { get { return this.Data.Id; } }
        /// <summary>The item's URL relative to its web.</summary>
        public String Url { get { return this.Data.FileRef == null ? null : this.ParentList.ParentWeb.ToWebRelative(this.Data.FileRef); } }
        public SPAttachmentCollection Attachments { get { return new SPAttachmentCollection(this.Data); } }

        public SPModerationInformation ModerationInformation
        {
            get { return this.ParentList.EnableModeration ? new SPModerationInformation(this) : null; }
        }

        public IEnumerable<SPListItemVersion> Versions
        {
            get { return this.Data.Versions.AsEnumerable().Reverse().Select(v => new SPListItemVersion(this.ParentList, v.Label, v.Values)).ToArray(); }
        }

        /// <summary>A field's value by internal name; a user is shown as "id;#name".</summary>
        public Object this[String fieldName]
        {
            get { return this.changes.TryGetValue(fieldName, out Object value) ? value : Show(this.ParentList, fieldName, this.Data.Value(fieldName)); }
            set { this.changes[fieldName] = value; }
        }

        public Object this[Guid fieldId]
        {
            get { return this[this.ParentList.Fields[fieldId].InternalName]; }
            set { this[this.ParentList.Fields[fieldId].InternalName] = value; }
        }

        /// <summary>A stored value as the object model gives it: users as "id;#name", dates in the web's time.</summary>
        internal static Object Show(SPList list, String fieldName, Object value)
        {
            if (value == null)
                return null;
            FieldData field = list.Data.Fields.FirstOrDefault(f => String.Equals(f.InternalName, fieldName, StringComparison.OrdinalIgnoreCase));
            if (field != null && field.Kind() == (Int32)SPFieldType.User && !(value is String))
            {
                Int32 id = Convert.ToInt32(value);
                return id + ";#" + list.ParentWeb.SiteData.Users.FirstOrDefault(u => u.Id == id)?.Title;
            }
            if (value is DateTime date)
                return list.ParentWeb.RegionalSettings.TimeZone.UTCToLocalTime(date.ToUniversalTime());
            return value is Int64 number ? (Object)(Int32)number : value;
        }

        /// <summary>A value set on the object model as the stand-in keeps it: users by id, dates in UTC.</summary>
        private static Object Keep(Object value, Boolean isUser)
        {
            if (value is SPUser user)
                return user.ID;
            if (value is Enum)
                return Convert.ToInt32(value);
            if (value is DateTime date)
                return date.Kind == DateTimeKind.Unspecified ? DateTime.SpecifyKind(date, DateTimeKind.Utc) : date.ToUniversalTime();
            if (isUser && value is String text && Regex.IsMatch(text, "^\\d+;#"))
                return Int32.Parse(text.Substring(0, text.IndexOf(';')));
            return value;
        }

        /// <summary>Saves the changes as a new version (where the list keeps versions), stamped with now and the current user unless they were set.</summary>
        public void Update() { this.Commit(true, true); }

        /// <summary>Saves the changes into the current version, stamped like Update.</summary>
        public void UpdateOverwriteVersion() { this.Commit(true, false); }

        /// <summary>Saves the changes into the current version without touching Modified or Editor.</summary>
        public void SystemUpdate() { this.Commit(false, false); }

        private void Commit(Boolean stamp, Boolean newVersion)
        {
            ListData list = this.ParentList.Data;
            Int32 user = this.ParentList.ParentWeb.CurrentUser.ID;
            var values = this.changes.ToDictionary(c => c.Key, c => Keep(c.Value, this.ParentList.Fields.Cast<SPField>().Any(f => f.InternalName == c.Key && f.Type == SPFieldType.User)));
            this.changes.Clear();
            values.TryGetValue("ID", out Object id);
            values.Remove("ID");
            if (!list.Items.Contains(this.Data))
            {
                this.Data.Id = id == null ? list.NextItemId++ : Convert.ToInt32(id);
                this.Data.Values["Author"] = this.Data.Values["Editor"] = user;
                this.Data.Values["Created"] = this.Data.Values["Modified"] = DateTime.UtcNow;
                foreach (var value in values)
                    this.Data.Values[value.Key] = value.Value;
                if (this.Data.IsFolder && !values.ContainsKey("FileLeafRef") && values.TryGetValue("Title", out Object title))
                    this.Data.Values["FileLeafRef"] = title;
                FarmData.Store.CompleteItem(list, this.Data);
                list.Items.Add(this.Data);
                list.NextItemId = Math.Max(list.NextItemId, this.Data.Id + 1);
            }
            else
            {
                if (!stamp)
                {
                    if (!values.ContainsKey("Modified")) values["Modified"] = this.Data.Value("Modified");
                    if (!values.ContainsKey("Editor")) values["Editor"] = this.Data.Value("Editor");
                }
                FarmData.Content.Update(list, this.Data, values, user, newVersion, Convert.ToString(this.Data.Value("_CheckinComment")));
            }
            FarmData.Save();
        }
    }

    public sealed class SPListItemCollection : IEnumerable
    {
        private readonly SPList list;
        private readonly List<ItemData> items;

        internal SPListItemCollection(SPList list, List<ItemData> items)
        {
            this.list = list;
            this.items = items;
        }

        public Int32 Count { get { return this.items.Count; } }

        public SPListItem this[Int32 index] { get { return new SPListItem(this.list, this.items[index]); } }

        public SPListItem Add(String folderUrl, SPFileSystemObjectType underlyingObjectType)
        {
            return this.list.NewItem(folderUrl, underlyingObjectType, null);
        }

        /// <summary>Deletes the item at the index from the list.</summary>
        public void Delete(Int32 index)
        {
            FarmData.Content.Delete(this.list.Data, this.items[index]);
            this.items.RemoveAt(index);
            FarmData.Save();
        }

        public IEnumerator GetEnumerator() { return this.items.Select(r => new SPListItem(this.list, r)).ToArray().GetEnumerator(); }
    }

    public sealed class SPListItemVersion
    {
        private readonly SPList list;
        private readonly Dictionary<String, Object> values;

        internal SPListItemVersion(SPList list, String label, Dictionary<String, Object> values)
        {
            this.list = list;
            this.VersionLabel = label;
            this.values = values;
        }

        public SPFieldCollection Fields { get { return this.list.Fields; } }
        public String VersionLabel { get; private set; }

        public Object this[String fieldName]
        {
            get { return this.values.TryGetValue(fieldName, out Object value) ? SPListItem.Show(this.list, fieldName, value) : null; }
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
        private readonly ItemData item;

        internal SPAttachmentCollection(ItemData item) { this.item = item; }

        /// <summary>Adds the attachment's name to the item; the stand-in's data keeps attachments by name.</summary>
        public void Add(String leafName, Byte[] data)
        {
            if (this.item.Attachments.Contains(leafName, StringComparer.OrdinalIgnoreCase))
                throw new SPException("An attachment named '" + leafName + "' already exists.");
            this.item.Attachments.Add(leafName);
        }

        public void Delete(String leafName)
        {
            if (this.item.Attachments.RemoveAll(a => String.Equals(a, leafName, StringComparison.OrdinalIgnoreCase)) == 0)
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
            String path = this.web.ToServerRelative(urlOfFile);
            ListData library = this.web.Data.Lists.FirstOrDefault(l => path.StartsWith(l.RootFolderUrl + "/", StringComparison.OrdinalIgnoreCase));
            if (library == null)
                throw new SPException("No document library holds " + urlOfFile);
            var item = new SPListItem(new SPList(this.web, library), FarmData.Content.SaveFile(library, path, file, true, modifiedBy.ID));
            item["Author"] = createdBy;
            item["Editor"] = modifiedBy;
            item["Created"] = DateTime.SpecifyKind(timeCreated, DateTimeKind.Utc);
            item["Modified"] = DateTime.SpecifyKind(timeLastModified, DateTimeKind.Utc);
            item.SystemUpdate();
            return new SPFile(this.web, path);
        }
    }

    public sealed class SPFile
    {
        private readonly String path;

        internal SPFile(SPWeb web, String serverRelativeUrl)
        {
            this.Web = web;
            this.path = serverRelativeUrl;
        }

        public enum SPCheckOutType { Online, Offline, None }

        public SPWeb Web { get; private set; }
        public SPListItem Item { get { return this.Web.GetListItem(this.path); } }
        public SPCheckOutType CheckOutType { get { return this.Item.Data.CheckedOutBy == null ? SPCheckOutType.None : SPCheckOutType.Online; } }

        /// <summary>Links in the file's text (href and src attributes).</summary>
        public IEnumerable<SPLink> ForwardLinks
        {
            get
            {
                Byte[] content = FarmData.Store.ReadContent(this.Item.Data.ContentFile);
                return Regex.Matches(Encoding.UTF8.GetString(content), "(?:href|src)\\s*=\\s*[\"']([^\"']+)[\"']", RegexOptions.IgnoreCase)
                    .Cast<Match>().Select(m => new SPLink(m.Groups[1].Value)).ToArray();
            }
        }

        public void CheckIn(String comment, SPCheckinType checkinType)
        {
            SPListItem item = this.Item;
            if (item.Data.CheckedOutBy == null)
                throw new SPException("The file is not checked out.");
            item.Data.CheckedOutBy = null;
            item["_CheckinComment"] = comment;
            if (checkinType == SPCheckinType.OverwriteCheckIn)
            {
                item.UpdateOverwriteVersion();
                item.Data.Versions.Last().Comment = comment;
                FarmData.Save();
            }
            else
                item.Update();
        }

        public void ReplaceLink(String oldUrl, String newUrl)
        {
            ItemData item = this.Item.Data;
            String text = Encoding.UTF8.GetString(FarmData.Store.ReadContent(item.ContentFile));
            Byte[] content = Encoding.UTF8.GetBytes(Regex.Replace(text, "((?:href|src)\\s*=\\s*[\"'])" + Regex.Escape(oldUrl) + "([\"'])", "${1}" + newUrl.Replace("$", "$$") + "$2", RegexOptions.IgnoreCase));
            item.ContentFile = item.Versions.Last().ContentFile = FarmData.Store.WriteContent(content);
            item.Size = item.Versions.Last().Size = content.LongLength;
            FarmData.Save();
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
        private readonly String path;

        internal SPFolder(SPWeb web, String serverRelativeUrl)
        {
            this.web = web;
            this.path = serverRelativeUrl;
        }

        /// <summary>The folder's URL relative to its web.</summary>
        public String Url { get { return this.web.ToWebRelative(this.path); } }

        /// <summary>The folder's item; null for a list's root folder.</summary>
        public SPListItem Item
        {
            get
            {
                var found = FarmData.Store.FindByUrl(this.path);
                if (found.list != null && found.item == null)
                    return null;
                if (found.item == null || !found.item.IsFolder)
                    throw new System.IO.FileNotFoundException("No folder at " + this.path);
                return new SPListItem(new SPList(this.web, found.list), found.item);
            }
        }

        internal SPList ParentList
        {
            get
            {
                ListData list = this.web.Data.Lists.FirstOrDefault(l => String.Equals(l.RootFolderUrl, this.path, StringComparison.OrdinalIgnoreCase)
                    || this.path.StartsWith(l.RootFolderUrl + "/", StringComparison.OrdinalIgnoreCase));
                return list == null ? null : new SPList(this.web, list);
            }
        }

        internal SPWeb ParentWeb { get { return this.web; } }
    }

    /// <summary>A field that shows a record of an external system (its schema names the system instance and entity).</summary>
    public class SPBusinessDataField : SPField
    {
        internal SPBusinessDataField(SPList list, FieldData data) : base(list, data) { }

        public String SystemInstanceName { get { return this.Data.Attr("SystemInstance"); } }
        public String EntityName { get { return this.Data.Attr("EntityName"); } }
    }
}
