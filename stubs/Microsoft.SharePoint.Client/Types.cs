// Stand-in for the SharePoint client object model types the parts call (Microsoft.SharePoint.Client): sites, webs,
// lists, fields, views, content types, items, files, folders, users, groups and permissions. Values are read from,
// and changes sent to, the SharePoint stand-in server through ClientContext.ExecuteQuery.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.XPath;

namespace Microsoft.SharePoint.Client
{
    public class Site : ClientObject
    {
        public Web RootWeb => Child<Web>("RootWeb");
        public string Url => Get<string>("Url");
        public string ServerRelativeUrl => Get<string>("ServerRelativeUrl");
        public Guid Id => Get<Guid>("Id");
        public Web OpenWeb(string strUrl) => PathTo<Web>("OpenWeb", strUrl);
        public Web OpenWebById(Guid gWebId) => PathTo<Web>("OpenWebById", gWebId);
        // Migration API: containers and queues are provisioned in the stand-in server's Azure Storage; a job imports a package.
        public ClientResult<ProvisionedMigrationContainersInfo> ProvisionMigrationContainers() => CallValue<ProvisionedMigrationContainersInfo>("ProvisionMigrationContainers");
        public ClientResult<ProvisionedMigrationQueueInfo> ProvisionMigrationQueue() => CallValue<ProvisionedMigrationQueueInfo>("ProvisionMigrationQueue");
        public ClientResult<ProvisionedTemporaryAzureContainerInfo> ProvisionTemporaryAzureContainer() => CallValue<ProvisionedTemporaryAzureContainerInfo>("ProvisionTemporaryAzureContainer");
        public ClientResult<Guid> CreateMigrationJob(Guid gWebId, string azureContainerSourceUri, string azureContainerManifestUri, string azureQueueReportUri)
            => CallValue<Guid>("CreateMigrationJob", gWebId, azureContainerSourceUri, azureContainerManifestUri, azureQueueReportUri);
        public ClientResult<Guid> CreateMigrationJobEncrypted(Guid gWebId, string azureContainerSourceUri, string azureContainerManifestUri, string azureQueueReportUri, EncryptionOption options)
            => CallValue<Guid>("CreateMigrationJobEncrypted", gWebId, azureContainerSourceUri, azureContainerManifestUri, azureQueueReportUri, options);
        public ClientResult<MigrationJobState> GetMigrationJobStatus(Guid id) => CallValue<MigrationJobState>("GetMigrationJobStatus", id);
        public ClientResult<bool> DeleteMigrationJob(Guid id) => CallValue<bool>("DeleteMigrationJob", id);
    }

    public enum MigrationJobState { None = 0, Queued = 2, Processing = 4 }

    public class EncryptionOption : ClientValueObject
    {
        public byte[] AES256CBCKey { get; set; }
    }

    public class ProvisionedMigrationContainersInfo : ClientValueObject
    {
        public Uri DataContainerUri { get; set; }
        public Uri MetadataContainerUri { get; set; }
        public byte[] EncryptionKey { get; set; }
    }

    public class ProvisionedMigrationQueueInfo : ClientValueObject
    {
        public Uri JobQueueUri { get; set; }
    }

    public class ProvisionedTemporaryAzureContainerInfo : ClientValueObject
    {
        public Uri Uri { get; set; }
    }

    public class SecurableObject : ClientObject
    {
        public bool HasUniqueRoleAssignments => Get<bool>("HasUniqueRoleAssignments");
        public RoleAssignmentCollection RoleAssignments => Child<RoleAssignmentCollection>("RoleAssignments");
        public void BreakRoleInheritance(bool copyRoleAssignments, bool clearSubscopes) => Invoke("BreakRoleInheritance", copyRoleAssignments, clearSubscopes);
    }

    public class Web : SecurableObject
    {
        public Guid Id => Get<Guid>("Id");
        public string Title { get => Get<string>("Title"); set => Set("Title", value); }
        public string Description { get => Get<string>("Description"); set => Set("Description", value); }
        public string Url => Get<string>("Url");
        public string ServerRelativeUrl { get => Get<string>("ServerRelativeUrl"); set => Set("ServerRelativeUrl", value); }
        public string WebTemplate => Get<string>("WebTemplate");
        public short Configuration => Get<short>("Configuration");
        public uint Language => Get<uint>("Language");
        public DateTime Created => Get<DateTime>("Created");
        public DateTime LastItemModifiedDate => Get<DateTime>("LastItemModifiedDate");
        public WebCollection Webs => Child<WebCollection>("Webs");
        public ListCollection Lists => Child<ListCollection>("Lists");
        public FieldCollection Fields => Child<FieldCollection>("Fields");
        public FieldCollection AvailableFields => Child<FieldCollection>("AvailableFields");
        public ContentTypeCollection ContentTypes => Child<ContentTypeCollection>("ContentTypes");
        public UserCollection SiteUsers => Child<UserCollection>("SiteUsers");
        public GroupCollection SiteGroups => Child<GroupCollection>("SiteGroups");
        public RoleDefinitionCollection RoleDefinitions => Child<RoleDefinitionCollection>("RoleDefinitions");
        public User CurrentUser => Child<User>("CurrentUser");
        public List SiteUserInfoList => Child<List>("SiteUserInfoList");
        public Folder RootFolder => Child<Folder>("RootFolder");
        public Web ParentWeb => Child<Web>("ParentWeb");
        public FeatureCollection Features => Child<FeatureCollection>("Features");
        public RegionalSettings RegionalSettings => Child<RegionalSettings>("RegionalSettings");
        public WebCollection GetSubwebsForCurrentUser(SubwebQuery query) => PathTo<WebCollection>("GetSubwebsForCurrentUser", query);
        public User EnsureUser(string logonName) => Call<User>("EnsureUser", logonName);
        public List GetList(string strUrl) => PathTo<List>("GetList", strUrl);
        public File GetFileByServerRelativeUrl(string serverRelativeUrl) => PathTo<File>("GetFileByServerRelativeUrl", serverRelativeUrl);
        public Folder GetFolderByServerRelativeUrl(string serverRelativeUrl) => PathTo<Folder>("GetFolderByServerRelativeUrl", serverRelativeUrl);
        public WebTemplateCollection GetAvailableWebTemplates(uint lcid, bool doIncludeCrossLanguage) => PathTo<WebTemplateCollection>("GetAvailableWebTemplates", lcid, doIncludeCrossLanguage);
        public ListTemplateCollection ListTemplates => Child<ListTemplateCollection>("ListTemplates");
        public Microsoft.BusinessData.MetadataModel.Entity GetEntity(string @namespace, string name) => PathTo<Microsoft.BusinessData.MetadataModel.Entity>("GetEntity", @namespace, name);
        public void Update() => Invoke("Update");
        public void DeleteObject() => Invoke("DeleteObject");
    }

    public class SubwebQuery : ClientValueObject
    {
    }

    public class RegionalSettings : ClientObject
    {
        public uint LocaleId => Get<uint>("LocaleId");
        public TimeZone TimeZone => Child<TimeZone>("TimeZone");
    }

    public class TimeZone : ClientObject
    {
        public int Id => Get<int>("Id");
        public string Description => Get<string>("Description");
        public TimeZoneInformation Information => Get<TimeZoneInformation>("Information");
    }

    public class TimeZoneInformation : ClientValueObject
    {
        public int Bias { get; set; }
        public int DaylightBias { get; set; }
    }

    public class WebCollection : ClientObjectCollection<Web> { }

    public class WebTemplate : ClientObject
    {
        public string Name => Get<string>("Name");
        public string Title => Get<string>("Title");
        public string Description => Get<string>("Description");
        public int Id => Get<int>("Id");
        public bool IsHidden => Get<bool>("IsHidden");
    }

    public class WebTemplateCollection : ClientObjectCollection<WebTemplate> { }

    public class ListTemplate : ClientObject
    {
        public string Name => Get<string>("Name");
        public string InternalName => Get<string>("InternalName");
        public string Description => Get<string>("Description");
        public int ListTemplateTypeKind => Get<int>("ListTemplateTypeKind");
        public BaseType BaseType => Get<BaseType>("BaseType");
        public bool Hidden => Get<bool>("Hidden");
        public string FeatureId => Get<string>("FeatureId");
    }

    public class ListTemplateCollection : ClientObjectCollection<ListTemplate> { }

    public class Feature : ClientObject
    {
        public string DisplayName => Get<string>("DisplayName");
    }

    public class FeatureCollection : ClientObjectCollection<Feature> { }

    public enum BaseType { None = -1, GenericList = 0, DocumentLibrary = 1, Unused = 2, DiscussionBoard = 3, Survey = 4, Issue = 5 }

    public class List : SecurableObject
    {
        public Guid Id => Get<Guid>("Id");
        public string Title { get => Get<string>("Title"); set => Set("Title", value); }
        public string Description { get => Get<string>("Description"); set => Set("Description", value); }
        public BaseType BaseType => Get<BaseType>("BaseType");
        public int BaseTemplate => Get<int>("BaseTemplate");
        public int ItemCount => Get<int>("ItemCount");
        public bool Hidden { get => Get<bool>("Hidden"); set => Set("Hidden", value); }
        public string DefaultViewUrl => Get<string>("DefaultViewUrl");
        public string ParentWebUrl => Get<string>("ParentWebUrl");
        public DateTime Created => Get<DateTime>("Created");
        public DateTime LastItemModifiedDate { get => Get<DateTime>("LastItemModifiedDate"); set => Set("LastItemModifiedDate", value); }
        public bool ContentTypesEnabled { get => Get<bool>("ContentTypesEnabled"); set => Set("ContentTypesEnabled", value); }
        public string DocumentTemplateUrl { get => Get<string>("DocumentTemplateUrl"); set => Set("DocumentTemplateUrl", value); }
        public bool EnableAttachments { get => Get<bool>("EnableAttachments"); set => Set("EnableAttachments", value); }
        public bool EnableFolderCreation { get => Get<bool>("EnableFolderCreation"); set => Set("EnableFolderCreation", value); }
        public bool EnableMinorVersions { get => Get<bool>("EnableMinorVersions"); set => Set("EnableMinorVersions", value); }
        public bool EnableModeration { get => Get<bool>("EnableModeration"); set => Set("EnableModeration", value); }
        public bool EnableVersioning { get => Get<bool>("EnableVersioning"); set => Set("EnableVersioning", value); }
        public bool ExcludeFromOfflineClient { get => Get<bool>("ExcludeFromOfflineClient"); set => Set("ExcludeFromOfflineClient", value); }
        public bool ForceCheckout { get => Get<bool>("ForceCheckout"); set => Set("ForceCheckout", value); }
        public int MajorVersionLimit { get => Get<int>("MajorVersionLimit"); set => Set("MajorVersionLimit", value); }
        public int MajorWithMinorVersionsLimit { get => Get<int>("MajorWithMinorVersionsLimit"); set => Set("MajorWithMinorVersionsLimit", value); }
        public bool OnQuickLaunch { get => Get<bool>("OnQuickLaunch"); set => Set("OnQuickLaunch", value); }
        public DraftVisibilityType DraftVersionVisibility { get => Get<DraftVisibilityType>("DraftVersionVisibility"); set => Set("DraftVersionVisibility", value); }
        public string SchemaXml => Get<string>("SchemaXml");
        public bool MultipleDataList { get => Get<bool>("MultipleDataList"); set => Set("MultipleDataList", value); }
        public string ImageUrl { get => Get<string>("ImageUrl"); set => Set("ImageUrl", value); }
        public string Direction { get => Get<string>("Direction"); set => Set("Direction", value); }
        public FieldCollection Fields => Child<FieldCollection>("Fields");
        public ViewCollection Views => Child<ViewCollection>("Views");
        public View DefaultView => Child<View>("DefaultView");
        public ContentTypeCollection ContentTypes => Child<ContentTypeCollection>("ContentTypes");
        public Folder RootFolder => Child<Folder>("RootFolder");
        public Web ParentWeb => Child<Web>("ParentWeb");
        public ListItemCollection GetItems(CamlQuery query) => PathTo<ListItemCollection>("GetItems", query);
        public ListItem GetItemById(int id) => PathTo<ListItem>("GetItemById", id);
        public ListItem GetItemById(string id) => PathTo<ListItem>("GetItemById", int.Parse(id));
        public void Update() => Invoke("Update");
        public void DeleteObject() => Invoke("DeleteObject");

        /// <summary>Reads the rows of a list as the server's list-data XML (rows of z:row ows_* attributes).</summary>
        public XPathNodeIterator GetItems(StringBuilder viewXml)
        {
            var result = CallValue<string>("GetItemsXml", viewXml.ToString());
            Context.ExecuteQuery();
            var doc = new XPathDocument(new StringReader(result.Value ?? "<rows/>"));
            return doc.CreateNavigator().Select("//*[local-name()='row']");
        }
    }

    public enum DraftVisibilityType { Reader = 0, Author = 1, Approver = 2 }

    public class ListCollection : ClientObjectCollection<List>
    {
        public List GetByTitle(string title) => PathTo<List>("GetByTitle", title);
        public List GetById(Guid id) => PathTo<List>("GetById", id);
        public List GetById(string id) => PathTo<List>("GetById", new Guid(id));
        public List Add(ListCreationInformation parameters) => Call<List>("Add", parameters);
    }

    public class ListCreationInformation : ClientValueObject
    {
        public string Title { get; set; }
        public string Description { get; set; }
        public string Url { get; set; }
        public int TemplateType { get; set; }
        public Guid TemplateFeatureId { get; set; }
        public int DocumentTemplateType { get; set; }
    }

    public class CamlQuery : ClientValueObject
    {
        public string ViewXml { get; set; }
        public string FolderServerRelativeUrl { get; set; }
        public ListItemCollectionPosition ListItemCollectionPosition { get; set; }
    }

    public class ListItemCollectionPosition : ClientValueObject
    {
        public string PagingInfo { get; set; }
    }

    public enum FileSystemObjectType { Invalid = -1, File = 0, Folder = 1, Web = 2 }

    public class ListItem : SecurableObject
    {
        public int Id => Get<int>("Id");
        public string DisplayName => Get<string>("DisplayName");
        public FileSystemObjectType FileSystemObjectType => Get<FileSystemObjectType>("FileSystemObjectType");
        public Dictionary<string, object> FieldValues => Get<Dictionary<string, object>>("FieldValues");
        public FieldStringValues FieldValuesAsText => Child<FieldStringValues>("FieldValuesAsText");
        public ContentType ContentType => Child<ContentType>("ContentType");
        public File File => Child<File>("File");
        public Folder Folder => Child<Folder>("Folder");
        public List ParentList => Child<List>("ParentList");

        public object this[string fieldName]
        {
            get { var fv = Props.TryGetValue("FieldValues", out var d) ? d as Dictionary<string, object> : null; return fv != null && fv.TryGetValue(fieldName, out var v) ? ClientValue.FromWire(v) : null; }
            set
            {
                if (!(Props.TryGetValue("FieldValues", out var d) && d is Dictionary<string, object> fv)) Props["FieldValues"] = fv = new Dictionary<string, object>();
                fv[fieldName] = value;
                Invoke("SetFieldValue", fieldName, value);
            }
        }

        public void Update() => Invoke("Update");
        public void DeleteObject() => Invoke("DeleteObject");
    }

    public class ListItemCollection : ClientObjectCollection<ListItem>
    {
        public ListItemCollectionPosition ListItemCollectionPosition => Props.TryGetValue("ListItemCollectionPosition", out var p) && p != null ? new ListItemCollectionPosition { PagingInfo = p.ToString() } : null;
        public ListItem GetById(int id) => PathTo<ListItem>("GetById", id);
    }

    public class FieldStringValues : ClientObject
    {
        public Dictionary<string, string> FieldValues
        {
            get { var r = new Dictionary<string, string>(); foreach (var kv in Props) r[kv.Key] = kv.Value?.ToString(); return r; }
        }
        public object this[string fieldName] => Props.TryGetValue(fieldName, out var v) ? v?.ToString() : null;
    }

    public class FieldLookupValue : ClientValueObject
    {
        public int LookupId { get; set; }
        public string LookupValue { get; set; }
    }

    /// <summary>A user field's value: the user's list item id and name.</summary>
    public class FieldUserValue : FieldLookupValue
    {
        public string Email { get; set; }
    }

    public class FieldUrlValue : ClientValueObject
    {
        public string Url { get; set; }
        public string Description { get; set; }
    }

    public enum FieldType
    {
        Invalid = 0, Integer = 1, Text = 2, Note = 3, DateTime = 4, Counter = 5, Choice = 6, Lookup = 7, Boolean = 8, Number = 9,
        Currency = 10, URL = 11, Computed = 12, Threading = 13, Guid = 14, MultiChoice = 15, GridChoice = 16, Calculated = 17,
        File = 18, Attachments = 19, User = 20, Recurrence = 21, CrossProjectLink = 22, ModStat = 23, Error = 24, ContentTypeId = 25,
        PageSeparator = 26, ThreadIndex = 27, WorkflowStatus = 28, AllDayEvent = 29, WorkflowEventType = 30, Geolocation = 31,
        OutcomeChoice = 32, MaxItems = 33,
        // Taxonomy fields are 'Invalid' kind fields of these type names; the stand-in gives them values of their own.
        Taxonomy = 100, TaxonomyMulti = 101, LookupMulti = 102, UserMulti = 103
    }

    [Flags]
    public enum AddFieldOptions { DefaultValue = 0, AddToDefaultContentType = 1, AddToNoContentType = 2, AddToAllContentTypes = 4, AddFieldInternalNameHint = 8, AddFieldToDefaultView = 16, AddFieldCheckDisplayName = 32 }

    public class Field : ClientObject
    {
        public Guid Id => Get<Guid>("Id");
        public string Title { get => Get<string>("Title"); set => Set("Title", value); }
        public string InternalName => Get<string>("InternalName");
        public string StaticName { get => Get<string>("StaticName"); set => Set("StaticName", value); }
        public string Description { get => Get<string>("Description"); set => Set("Description", value); }
        public string Group { get => Get<string>("Group"); set => Set("Group", value); }
        public FieldType FieldTypeKind { get => Get<FieldType>("FieldTypeKind"); set => Set("FieldTypeKind", value); }
        public string TypeAsString { get => Get<string>("TypeAsString"); set => Set("TypeAsString", value); }
        public string SchemaXml { get => Get<string>("SchemaXml"); set => Set("SchemaXml", value); }
        public string SchemaXmlWithResourceTokens => Get<string>("SchemaXmlWithResourceTokens");
        public bool Hidden { get => Get<bool>("Hidden"); set => Set("Hidden", value); }
        public bool ReadOnlyField { get => Get<bool>("ReadOnlyField"); set => Set("ReadOnlyField", value); }
        public bool Required { get => Get<bool>("Required"); set => Set("Required", value); }
        public bool Sealed => Get<bool>("Sealed");
        public bool FromBaseType => Get<bool>("FromBaseType");
        public bool EnforceUniqueValues { get => Get<bool>("EnforceUniqueValues"); set => Set("EnforceUniqueValues", value); }
        public bool Indexed { get => Get<bool>("Indexed"); set => Set("Indexed", value); }
        public string DefaultValue { get => Get<string>("DefaultValue"); set => Set("DefaultValue", value); }
        public string Scope => Get<string>("Scope");
        public void Update() => Invoke("Update");
        public void DeleteObject() => Invoke("DeleteObject");
    }

    public class FieldCollection : ClientObjectCollection<Field>
    {
        public string SchemaXml => Get<string>("SchemaXml");
        public Field AddFieldAsXml(string schemaXml, bool addToDefaultView, AddFieldOptions options) => Call<Field>("AddFieldAsXml", schemaXml, addToDefaultView, options);
        public Field GetByInternalNameOrTitle(string strName) => PathTo<Field>("GetByInternalNameOrTitle", strName);
        public Field GetByTitle(string title) => PathTo<Field>("GetByTitle", title);
        public Field GetById(Guid id) => PathTo<Field>("GetById", id);
        public Field Add(Field field) => Call<Field>("Add", field);
    }

    public class FieldLink : ClientObject
    {
        public Guid Id => Get<Guid>("Id");
        public string Name => Get<string>("Name");
        public bool Hidden { get => Get<bool>("Hidden"); set => Set("Hidden", value); }
        public bool Required { get => Get<bool>("Required"); set => Set("Required", value); }
    }

    public class FieldLinkCollection : ClientObjectCollection<FieldLink>
    {
        public FieldLink Add(FieldLinkCreationInformation parameters) => Call<FieldLink>("Add", parameters);
        public FieldLink GetById(Guid id) => PathTo<FieldLink>("GetById", id);
    }

    public class FieldLinkCreationInformation : ClientValueObject
    {
        private Field _field;
        public Field Field { get => _field; set => _field = value; }
        internal override object ToWire() => new Dictionary<string, object> { ["_type"] = "FieldLinkCreationInformation", ["Field"] = ClientRuntimeContext.Wire(_field) };
    }

    public class ContentTypeId : ClientValueObject
    {
        public string StringValue { get; set; }
        public override string ToString() => StringValue;
    }

    public class ContentType : ClientObject
    {
        public ContentTypeId Id => Get<ContentTypeId>("Id");
        public string StringId => Get<string>("StringId");
        public string Name { get => Get<string>("Name"); set => Set("Name", value); }
        public string Description { get => Get<string>("Description"); set => Set("Description", value); }
        public string Group { get => Get<string>("Group"); set => Set("Group", value); }
        public bool Hidden { get => Get<bool>("Hidden"); set => Set("Hidden", value); }
        public bool ReadOnly => Get<bool>("ReadOnly");
        public bool Sealed => Get<bool>("Sealed");
        public string SchemaXml => Get<string>("SchemaXml");
        public ContentType Parent => Child<ContentType>("Parent");
        public FieldCollection Fields => Child<FieldCollection>("Fields");
        public FieldLinkCollection FieldLinks => Child<FieldLinkCollection>("FieldLinks");
        public void Update(bool updateChildren) => Invoke("Update", updateChildren);
        public void DeleteObject() => Invoke("DeleteObject");
    }

    public class ContentTypeCollection : ClientObjectCollection<ContentType>
    {
        public ContentType Add(ContentTypeCreationInformation parameters) => Call<ContentType>("Add", parameters);
        public ContentType GetById(string contentTypeId) => PathTo<ContentType>("GetById", contentTypeId);
        public ContentType AddExistingContentType(ContentType contentType) => Call<ContentType>("AddExistingContentType", contentType);
    }

    public class ContentTypeCreationInformation : ClientValueObject
    {
        public string Name { get; set; }
        public string Description { get; set; }
        public string Group { get; set; }
        public string Id { get; set; }
        public ContentType ParentContentType { get; set; }
    }

    public class View : ClientObject
    {
        public Guid Id => Get<Guid>("Id");
        public string Title { get => Get<string>("Title"); set => Set("Title", value); }
        public string ViewQuery { get => Get<string>("ViewQuery"); set => Set("ViewQuery", value); }
        public uint RowLimit { get => Get<uint>("RowLimit"); set => Set("RowLimit", value); }
        public bool Paged { get => Get<bool>("Paged"); set => Set("Paged", value); }
        public bool DefaultView { get => Get<bool>("DefaultView"); set => Set("DefaultView", value); }
        public bool Hidden { get => Get<bool>("Hidden"); set => Set("Hidden", value); }
        public bool PersonalView => Get<bool>("PersonalView");
        public string ServerRelativeUrl => Get<string>("ServerRelativeUrl");
        public string HtmlSchemaXml => Get<string>("HtmlSchemaXml");
        public string JSLink { get => Get<string>("JSLink"); set => Set("JSLink", value); }
        public string ListViewXml { get => Get<string>("ListViewXml"); set => Set("ListViewXml", value); }
        public string Aggregations { get => Get<string>("Aggregations"); set => Set("Aggregations", value); }
        public string Scope => Get<string>("Scope");
        public ViewFieldCollection ViewFields => Child<ViewFieldCollection>("ViewFields");
        public void Update() => Invoke("Update");
        public void DeleteObject() => Invoke("DeleteObject");
    }

    public class ViewCollection : ClientObjectCollection<View>
    {
        public View GetByTitle(string strTitle) => PathTo<View>("GetByTitle", strTitle);
        public View GetById(Guid guidId) => PathTo<View>("GetById", guidId);
    }

    public class ViewFieldCollection : ClientObject, IEnumerable<string>
    {
        private readonly List<string> _names = new List<string>();
        public int Count => _names.Count;
        public string this[int index] => _names[index];
        public string SchemaXml => Get<string>("SchemaXml");
        public void Add(string strField) { _names.Add(strField); Invoke("Add", strField); }
        public void Remove(string strField) { _names.Remove(strField); Invoke("Remove", strField); }
        public void RemoveAll() { _names.Clear(); Invoke("RemoveAll"); }
        public IEnumerator<string> GetEnumerator() => _names.GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
        internal override void FillItems(System.Collections.ArrayList items) { _names.Clear(); foreach (var o in items) _names.Add(o?.ToString()); }
    }

    public class Folder : ClientObject
    {
        public string Name => Get<string>("Name");
        public string ServerRelativeUrl => Get<string>("ServerRelativeUrl");
        public string Url => Get<string>("Url");
        public int ItemCount => Get<int>("ItemCount");
        public DateTime TimeCreated => Get<DateTime>("TimeCreated");
        public DateTime TimeLastModified => Get<DateTime>("TimeLastModified");
        public string WelcomePage { get => Get<string>("WelcomePage"); set => Set("WelcomePage", value); }
        public FolderCollection Folders => Child<FolderCollection>("Folders");
        public FileCollection Files => Child<FileCollection>("Files");
        public Folder ParentFolder => Child<Folder>("ParentFolder");
        public ListItem ListItemAllFields => Child<ListItem>("ListItemAllFields");
        public PropertyValues Properties => Child<PropertyValues>("Properties");
        /// <summary>Saves the folder with the property bag values set through Properties.FieldValues.</summary>
        public void Update()
        {
            foreach (var kv in Properties.FieldValues) Properties.Invoke("SetValue", kv.Key, kv.Value);
            Invoke("Update");
        }
        public void DeleteObject() => Invoke("DeleteObject");
    }

    public class FolderCollection : ClientObjectCollection<Folder>
    {
        public Folder Add(string url) => Call<Folder>("Add", url);
    }

    public class PropertyValues : ClientObject
    {
        private Dictionary<string, object> _values;
        public Dictionary<string, object> FieldValues
        {
            get
            {
                if (_values == null) { _values = new Dictionary<string, object>(); foreach (var kv in Props) _values[kv.Key] = kv.Value; }
                return _values;
            }
        }
        public object this[string propertyName]
        {
            get => FieldValues.TryGetValue(propertyName, out var v) ? v : null;
            set { FieldValues[propertyName] = value; Invoke("SetValue", propertyName, value); }
        }
        internal override void Fill(Dictionary<string, object> data) { base.Fill(data); _values = null; }
    }

    public class File : ClientObject
    {
        public string Name => Get<string>("Name");
        public string ServerRelativeUrl => Get<string>("ServerRelativeUrl");
        public string Url => Get<string>("Url");
        public long Length => Get<long>("Length");
        public int UIVersion => Get<int>("UIVersion");
        public DateTime TimeCreated => Get<DateTime>("TimeCreated");
        public DateTime TimeLastModified => Get<DateTime>("TimeLastModified");
        public CheckOutType CheckOutType => Get<CheckOutType>("CheckOutType");
        public bool Exists => Get<bool>("Exists");
        public string CheckInComment => Get<string>("CheckInComment");
        public User Author => Child<User>("Author");
        public User ModifiedBy => Child<User>("ModifiedBy");
        public ListItem ListItemAllFields => Child<ListItem>("ListItemAllFields");
        public FileVersionCollection Versions => Child<FileVersionCollection>("Versions");
        public void Publish(string comment) => Invoke("Publish", comment);
        public void Approve(string comment) => Invoke("Approve", comment);
        public void DeleteObject() => Invoke("DeleteObject");

        public static FileInformation OpenBinaryDirect(ClientContext context, string serverRelativeUrl)
        {
            var f = context.Web.GetFileByServerRelativeUrl(serverRelativeUrl);
            var r = f.CallValue<byte[]>("OpenBinary");
            context.ExecuteQuery();
            return new FileInformation(new MemoryStream(r.Value ?? new byte[0]));
        }

    }

    public class FileInformation : IDisposable
    {
        internal FileInformation(Stream stream) { Stream = stream; }
        public Stream Stream { get; }
        public void Dispose() => Stream.Dispose();
    }

    public enum CheckOutType { Online = 0, Offline = 1, None = 2 }

    public class FileCollection : ClientObjectCollection<File> { }

    public class FileVersion : ClientObject
    {
        public int ID => Get<int>("ID");
        public string VersionLabel => Get<string>("VersionLabel");
        public bool IsCurrentVersion => Get<bool>("IsCurrentVersion");
        public DateTime Created => Get<DateTime>("Created");
        public string CheckInComment => Get<string>("CheckInComment");
        public string Url => Get<string>("Url");
        public int Size => Get<int>("Size");
        public User CreatedBy => Child<User>("CreatedBy");
    }

    public class FileVersionCollection : ClientObjectCollection<FileVersion> { }

    public class Principal : ClientObject
    {
        public int Id => Get<int>("Id");
        public string LoginName => Get<string>("LoginName");
        public string Title { get => Get<string>("Title"); set => Set("Title", value); }
        public Utilities.PrincipalType PrincipalType => Get<Utilities.PrincipalType>("PrincipalType");
    }

    public class User : Principal
    {
        public string Email { get => Get<string>("Email"); set => Set("Email", value); }
        public bool IsSiteAdmin { get => Get<bool>("IsSiteAdmin"); set => Set("IsSiteAdmin", value); }
        public UserIdInfo UserId => Get<UserIdInfo>("UserId");
        public GroupCollection Groups => Child<GroupCollection>("Groups");
        public void Update() => Invoke("Update");
    }

    public class UserIdInfo : ClientValueObject
    {
        public string NameId { get; set; }
        public string NameIdIssuer { get; set; }
    }

    public class UserCollection : ClientObjectCollection<User>
    {
        public User GetById(int id) => PathTo<User>("GetById", id);
    }

    public class Group : Principal
    {
        public string Description { get => Get<string>("Description"); set => Set("Description", value); }
        public Principal Owner { get => Child<Principal>("Owner"); set => Set("Owner", value); }
        public UserCollection Users => Child<UserCollection>("Users");
        public bool OnlyAllowMembersViewMembership { get => Get<bool>("OnlyAllowMembersViewMembership"); set => Set("OnlyAllowMembersViewMembership", value); }
        public void Update() => Invoke("Update");
    }

    public class GroupCollection : ClientObjectCollection<Group>
    {
        public Group GetById(int id) => PathTo<Group>("GetById", id);
        public Group GetByName(string name) => PathTo<Group>("GetByName", name);
    }

    public class RoleAssignment : ClientObject
    {
        public int PrincipalId => Get<int>("PrincipalId");
        public Principal Member => Child<Principal>("Member");
        public RoleDefinitionBindingCollection RoleDefinitionBindings => Child<RoleDefinitionBindingCollection>("RoleDefinitionBindings");
        public void Update() => Invoke("Update");
        public void DeleteObject() => Invoke("DeleteObject");
    }

    public class RoleAssignmentCollection : ClientObjectCollection<RoleAssignment>
    {
        public RoleAssignment Add(Principal principal, RoleDefinitionBindingCollection roleBindings) => Call<RoleAssignment>("Add", principal, roleBindings);
    }

    public class RoleDefinition : ClientObject
    {
        public int Id => Get<int>("Id");
        public string Name { get => Get<string>("Name"); set => Set("Name", value); }
        public string Description { get => Get<string>("Description"); set => Set("Description", value); }
        public bool Hidden => Get<bool>("Hidden");
        public int Order { get => Get<int>("Order"); set => Set("Order", value); }
        public RoleType RoleTypeKind => Get<RoleType>("RoleTypeKind");
        public BasePermissions BasePermissions { get => Get<BasePermissions>("BasePermissions"); set => Set("BasePermissions", value); }
        public void Update() => Invoke("Update");
        public void DeleteObject() => Invoke("DeleteObject");
    }

    public enum RoleType { None = 0, Guest = 1, Reader = 2, Contributor = 3, WebDesigner = 4, Administrator = 5, Editor = 6 }

    public class RoleDefinitionCollection : ClientObjectCollection<RoleDefinition>
    {
        public RoleDefinition Add(RoleDefinitionCreationInformation parameters) => Call<RoleDefinition>("Add", parameters);
        public RoleDefinition GetById(int id) => PathTo<RoleDefinition>("GetById", id);
        public RoleDefinition GetByName(string name) => PathTo<RoleDefinition>("GetByName", name);
    }

    public class RoleDefinitionCreationInformation : ClientValueObject
    {
        public string Name { get; set; }
        public string Description { get; set; }
        public int Order { get; set; }
        public BasePermissions BasePermissions { get; set; }
    }

    /// <summary>The role definitions of an assignment; made on the client, then sent with RoleAssignments.Add.</summary>
    public class RoleDefinitionBindingCollection : ClientObjectCollection<RoleDefinition>
    {
        private RoleDefinitionBindingCollection() { }
        public RoleDefinitionBindingCollection(ClientRuntimeContext context)
        {
            Context = context; ObjectId = context.NewId(); PathName = "NewRoleDefinitionBindingCollection"; PathArgs = new object[0];
        }
        public void Add(RoleDefinition roleDefinition) { AddLocal(roleDefinition); Invoke("Add", roleDefinition); }
        public void Remove(RoleDefinition roleDefinition) { ItemList.Remove(roleDefinition); Invoke("Remove", roleDefinition); }
        public void RemoveAll() { ItemList.Clear(); Invoke("RemoveAll"); }
        public RoleDefinition GetById(int id) => this.FirstOrDefault(r => r.Props.ContainsKey("Id") && r.Id == id) ?? PathTo<RoleDefinition>("GetById", id);
    }

    public enum PermissionKind
    {
        EmptyMask = 0, ViewListItems = 1, AddListItems = 2, EditListItems = 3, DeleteListItems = 4, ApproveItems = 5, OpenItems = 6,
        ViewVersions = 7, DeleteVersions = 8, CancelCheckout = 9, ManagePersonalViews = 10, ManageLists = 12, ViewFormPages = 13,
        AnonymousSearchAccessList = 14, Open = 17, ViewPages = 18, AddAndCustomizePages = 19, ApplyThemeAndBorder = 20,
        ApplyStyleSheets = 21, ViewUsageData = 22, CreateSSCSite = 23, ManageSubwebs = 24, CreateGroups = 25, ManagePermissions = 26,
        BrowseDirectories = 27, BrowseUserInfo = 28, AddDelPrivateWebParts = 29, UpdatePersonalWebParts = 30, ManageWeb = 31,
        AnonymousSearchAccessWebLists = 32, UseClientIntegration = 37, UseRemoteAPIs = 38, ManageAlerts = 39, CreateAlerts = 40,
        EditMyUserInfo = 41, EnumeratePermissions = 63, FullMask = 65
    }

    public class BasePermissions : ClientValueObject
    {
        public uint High { get; set; }
        public uint Low { get; set; }
        public void Set(PermissionKind perm)
        {
            if (perm == PermissionKind.FullMask) { Low = High = uint.MaxValue; return; }
            if (perm == PermissionKind.EmptyMask) { Low = High = 0; return; }
            int bit = (int)perm - 1;
            if (bit < 32) Low |= 1u << bit; else High |= 1u << (bit - 32);
        }
        public void Clear(PermissionKind perm)
        {
            int bit = (int)perm - 1;
            if (bit < 0 || bit > 63) return;
            if (bit < 32) Low &= ~(1u << bit); else High &= ~(1u << (bit - 32));
        }
    }

}
