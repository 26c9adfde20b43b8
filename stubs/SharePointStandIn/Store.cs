// Stand-in for a SharePoint farm's content database: the sites, webs, lists, fields, content types, views, items,
// files, versions, users, groups, role definitions/assignments and term stores the stand-in server answers from.
// Kept as farm.json (file contents under files/) in the data folder; a seed.json there fills a new data folder.
// Seed format (what is left out gets defaults: a root site "/", a Documents library, groups, role definitions):
//   {"Version":"15.0.0.4569","Sites":[{"RootWeb":{"Title":"Team","ServerRelativeUrl":"/sites/team",
//     "Lists":[{"Title":"Docs","BaseTemplate":101,"Items":[{"Values":{"FileLeafRef":"a.docx","Title":"A"}}]}],
//     "Webs":[{"Title":"Sub","ServerRelativeUrl":"/sites/team/sub"}]},
//     "Users":[{"Id":7,"LoginName":"i:0#.w|contoso\\bob","Title":"Bob"}]}]}
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Newtonsoft.Json;

namespace SharePointStandIn
{
    public class Farm
    {
        public string Version { get; set; } = "16.0.0.0";
        public List<SiteData> Sites { get; set; } = new List<SiteData>();
        public List<TermStoreData> TermStores { get; set; } = new List<TermStoreData>();
        public List<BcsEntityData> BcsEntities { get; set; } = new List<BcsEntityData>();
    }

    public class SiteData
    {
        public Guid Id { get; set; } = Guid.NewGuid();
        public WebData RootWeb { get; set; } = new WebData();
        public List<UserData> Users { get; set; } = new List<UserData>();
        public List<GroupData> Groups { get; set; } = new List<GroupData>();
        public List<RoleDefData> RoleDefinitions { get; set; } = new List<RoleDefData>();
        public int NextPrincipalId { get; set; } = 100;
        [JsonIgnore] public string Url => RootWeb.ServerRelativeUrl;
    }

    public class SecurableData
    {
        public bool HasUniqueRoleAssignments { get; set; }
        public List<RoleAssignmentData> RoleAssignments { get; set; } = new List<RoleAssignmentData>();
    }

    public class WebData : SecurableData
    {
        public Guid Id { get; set; } = Guid.NewGuid();
        public string Title { get; set; } = "Home";
        public string Description { get; set; } = "";
        public string ServerRelativeUrl { get; set; } = "/";
        public string WebTemplate { get; set; } = "STS";
        public short Configuration { get; set; }
        public int Language { get; set; } = 1033;
        public DateTime Created { get; set; } = DateTime.UtcNow;
        public DateTime LastItemModifiedDate { get; set; } = DateTime.UtcNow;
        public List<WebData> Webs { get; set; } = new List<WebData>();
        public List<ListData> Lists { get; set; } = new List<ListData>();
        public List<FieldData> Fields { get; set; } = new List<FieldData>();
        public List<ContentTypeData> ContentTypes { get; set; } = new List<ContentTypeData>();
        public List<Guid> Features { get; set; } = new List<Guid>();
        public Dictionary<string, string> Properties { get; set; } = new Dictionary<string, string>();
    }

    public class ListData : SecurableData
    {
        public Guid Id { get; set; } = Guid.NewGuid();
        public string Title { get; set; }
        public string Description { get; set; } = "";
        public string RootFolderUrl { get; set; }
        public int BaseTemplate { get; set; } = 100;
        public int BaseType => BaseTemplate == 101 || BaseTemplate == 109 || BaseTemplate == 115 || BaseTemplate == 119 || BaseTemplate == 850 ? 1 : 0;
        public bool Hidden { get; set; }
        public bool EnableVersioning { get; set; }
        public bool EnableMinorVersions { get; set; }
        public bool EnableModeration { get; set; }
        public bool EnableAttachments { get; set; } = true;
        public bool EnableFolderCreation { get; set; } = true;
        public bool ContentTypesEnabled { get; set; }
        public bool ForceCheckout { get; set; }
        public bool ExcludeFromOfflineClient { get; set; }
        public bool OnQuickLaunch { get; set; }
        public int MajorVersionLimit { get; set; }
        public int MajorWithMinorVersionsLimit { get; set; }
        public int DraftVersionVisibility { get; set; }
        public string DocumentTemplateUrl { get; set; }
        public string ImageUrl { get; set; } = "/_layouts/15/images/itgen.png";
        public DateTime Created { get; set; } = DateTime.UtcNow;
        public DateTime LastItemModifiedDate { get; set; } = DateTime.UtcNow;
        public List<FieldData> Fields { get; set; } = new List<FieldData>();
        public List<ViewData> Views { get; set; } = new List<ViewData>();
        public List<ContentTypeData> ContentTypes { get; set; } = new List<ContentTypeData>();
        public List<ItemData> Items { get; set; } = new List<ItemData>();
        public Dictionary<string, string> RootFolderProperties { get; set; } = new Dictionary<string, string>();
        // The list's workflow associations: name, and the id of the workflow template each is built on.
        public Dictionary<string, string> WorkflowAssociations { get; set; } = new Dictionary<string, string>();
        public int NextItemId { get; set; } = 1;
    }

    public class FieldData
    {
        public Guid Id { get; set; } = Guid.NewGuid();
        public string InternalName { get; set; }
        public string StaticName { get; set; }
        public string Title { get; set; }
        public string TypeAsString { get; set; } = "Text";
        public string Group { get; set; } = "Custom Columns";
        public string Description { get; set; } = "";
        public bool Hidden { get; set; }
        public bool ReadOnlyField { get; set; }
        public bool Required { get; set; }
        public bool Sealed { get; set; }
        public bool FromBaseType { get; set; }
        public bool Indexed { get; set; }
        public bool EnforceUniqueValues { get; set; }
        public string DefaultValue { get; set; }
        /// <summary>The field's own schema as it was added; attributes above are read from it.</summary>
        public string SchemaXml { get; set; }

        public string Schema()
        {
            XElement x;
            try { x = XElement.Parse(string.IsNullOrEmpty(SchemaXml) ? "<Field/>" : SchemaXml); } catch { x = new XElement("Field"); }
            x.SetAttributeValue("ID", "{" + Id + "}");
            x.SetAttributeValue("Name", InternalName);
            x.SetAttributeValue("StaticName", StaticName ?? InternalName);
            x.SetAttributeValue("DisplayName", Title);
            x.SetAttributeValue("Type", TypeAsString);
            if (!string.IsNullOrEmpty(Group)) x.SetAttributeValue("Group", Group);
            if (Hidden) x.SetAttributeValue("Hidden", "TRUE");
            if (ReadOnlyField) x.SetAttributeValue("ReadOnly", "TRUE");
            if (Required) x.SetAttributeValue("Required", "TRUE");
            return x.ToString(SaveOptions.DisableFormatting);
        }

        public string Attr(string name) => TryParse()?.Attribute(name)?.Value;
        private XElement TryParse() { try { return string.IsNullOrEmpty(SchemaXml) ? null : XElement.Parse(SchemaXml); } catch { return null; } }

        public static FieldData FromSchema(string schemaXml)
        {
            var x = XElement.Parse(schemaXml);
            var f = new FieldData { SchemaXml = schemaXml };
            if (Guid.TryParse(x.Attribute("ID")?.Value, out var id)) f.Id = id;
            f.InternalName = x.Attribute("Name")?.Value ?? x.Attribute("StaticName")?.Value ?? x.Attribute("DisplayName")?.Value;
            f.StaticName = x.Attribute("StaticName")?.Value ?? f.InternalName;
            f.Title = x.Attribute("DisplayName")?.Value ?? f.InternalName;
            f.TypeAsString = x.Attribute("Type")?.Value ?? "Text";
            f.Group = x.Attribute("Group")?.Value ?? "";
            f.Description = x.Attribute("Description")?.Value ?? "";
            f.Hidden = string.Equals(x.Attribute("Hidden")?.Value, "TRUE", StringComparison.OrdinalIgnoreCase);
            f.ReadOnlyField = string.Equals(x.Attribute("ReadOnly")?.Value, "TRUE", StringComparison.OrdinalIgnoreCase);
            f.Required = string.Equals(x.Attribute("Required")?.Value, "TRUE", StringComparison.OrdinalIgnoreCase);
            f.DefaultValue = x.Element("Default")?.Value;
            return f;
        }

        public FieldData Copy() => JsonConvert.DeserializeObject<FieldData>(JsonConvert.SerializeObject(this));

        /// <summary>FieldTypeKind of the client object model for this field's type name.</summary>
        public int Kind()
        {
            switch (TypeAsString)
            {
                case "Integer": return 1; case "Text": return 2; case "Note": return 3; case "DateTime": return 4; case "Counter": return 5;
                case "Choice": return 6; case "Lookup": case "LookupMulti": return 7; case "Boolean": return 8; case "Number": return 9;
                case "Currency": return 10; case "URL": return 11; case "Computed": return 12; case "Guid": return 14; case "MultiChoice": return 15;
                case "Calculated": return 17; case "File": return 18; case "Attachments": return 19; case "User": case "UserMulti": return 20;
                case "ModStat": return 23; case "ContentTypeId": return 25; default: return 0;
            }
        }
    }

    public class ViewData
    {
        public Guid Id { get; set; } = Guid.NewGuid();
        public string Title { get; set; }
        public List<string> ViewFields { get; set; } = new List<string>();
        public string Query { get; set; } = "";
        public uint RowLimit { get; set; } = 30;
        public bool Paged { get; set; } = true;
        public bool DefaultView { get; set; }
        public bool Hidden { get; set; }
        public bool PersonalView { get; set; }
        public string Scope { get; set; } = "Default";
        public string ServerRelativeUrl { get; set; }
    }

    public class ContentTypeData
    {
        public string Id { get; set; }
        public string Name { get; set; }
        public string Group { get; set; } = "Custom Content Types";
        public string Description { get; set; } = "";
        public bool Hidden { get; set; }
        public bool ReadOnly { get; set; }
        public bool Sealed { get; set; }
        public string DocumentTemplate { get; set; } = "";
        public List<Guid> FieldLinks { get; set; } = new List<Guid>();
    }

    public class ItemData : SecurableData
    {
        public int Id { get; set; }
        public Guid UniqueId { get; set; } = Guid.NewGuid();
        public Dictionary<string, object> Values { get; set; } = new Dictionary<string, object>();
        /// <summary>Name of the file under files/ holding a document's current content.</summary>
        public string ContentFile { get; set; }
        public long Size { get; set; }
        public List<VersionData> Versions { get; set; } = new List<VersionData>();
        public List<string> Attachments { get; set; } = new List<string>();
        public string CheckedOutBy { get; set; }

        [JsonIgnore] public bool IsFolder => Convert.ToInt32(Values.TryGetValue("FSObjType", out var v) ? v : 0) == 1;
        [JsonIgnore] public string FileRef => Values.TryGetValue("FileRef", out var v) ? v?.ToString() : null;
        [JsonIgnore] public string LeafName => Values.TryGetValue("FileLeafRef", out var v) ? v?.ToString() : null;
        [JsonIgnore] public string DirRef => Values.TryGetValue("FileDirRef", out var v) ? v?.ToString() : null;
        public object Value(string name) => Values.TryGetValue(name, out var v) ? v : null;
    }

    public class VersionData
    {
        public int VersionId { get; set; }
        public string Label { get; set; }
        public DateTime Created { get; set; } = DateTime.UtcNow;
        public int CreatedBy { get; set; }
        public string Comment { get; set; } = "";
        public string ContentFile { get; set; }
        public long Size { get; set; }
        public Dictionary<string, object> Values { get; set; } = new Dictionary<string, object>();
    }

    public class UserData
    {
        public int Id { get; set; }
        public string LoginName { get; set; }
        public string Title { get; set; }
        public string Email { get; set; } = "";
        public bool IsSiteAdmin { get; set; }
        public int PrincipalType { get; set; } = 1;
    }

    public class GroupData
    {
        public int Id { get; set; }
        public string Title { get; set; }
        public string Description { get; set; } = "";
        public int OwnerId { get; set; }
        public List<int> Members { get; set; } = new List<int>();
    }

    public class RoleDefData
    {
        public int Id { get; set; }
        public string Name { get; set; }
        public string Description { get; set; } = "";
        public uint Low { get; set; }
        public uint High { get; set; }
        public int RoleTypeKind { get; set; }
        public int Order { get; set; }
        public bool Hidden { get; set; }
    }

    public class RoleAssignmentData
    {
        public int PrincipalId { get; set; }
        public List<int> RoleDefinitionIds { get; set; } = new List<int>();
    }

    public class TermStoreData
    {
        public Guid Id { get; set; } = Guid.NewGuid();
        public string Name { get; set; } = "Managed Metadata Service";
        public int DefaultLanguage { get; set; } = 1033;
        public Guid KeywordsTermSetId { get; set; }
        public List<TermGroupData> Groups { get; set; } = new List<TermGroupData>();
    }

    public class TermGroupData
    {
        public Guid Id { get; set; } = Guid.NewGuid();
        public string Name { get; set; }
        public List<TermSetData> TermSets { get; set; } = new List<TermSetData>();
    }

    public class TermSetData
    {
        public Guid Id { get; set; } = Guid.NewGuid();
        public string Name { get; set; }
        public bool IsOpenForTermCreation { get; set; }
        public List<TermData> Terms { get; set; } = new List<TermData>();
    }

    public class TermData
    {
        public Guid Id { get; set; } = Guid.NewGuid();
        public string Name { get; set; }
        public Guid ParentId { get; set; }
        public bool IsDeprecated { get; set; }
        public List<string> Labels { get; set; } = new List<string>();
    }

    public class BcsEntityData
    {
        public string Namespace { get; set; }
        public string Name { get; set; }
        public string LobSystemInstance { get; set; } = "Default";
        public List<string> Identifiers { get; set; } = new List<string>();
        public List<string> IdentifierTypes { get; set; } = new List<string>();
        public List<Dictionary<string, object>> Instances { get; set; } = new List<Dictionary<string, object>>();
    }

    /// <summary>The farm in the data folder, with the look-ups the handlers share. Callers lock on it.</summary>
    public class Store
    {
        private readonly string _folder;
        public Farm Farm { get; private set; }

        public Store(string folder)
        {
            _folder = folder;
            Directory.CreateDirectory(Path.Combine(folder, "files"));
            var farmFile = Path.Combine(folder, "farm.json");
            var seedFile = Path.Combine(folder, "seed.json");
            if (System.IO.File.Exists(farmFile)) Farm = JsonConvert.DeserializeObject<Farm>(System.IO.File.ReadAllText(farmFile));
            else if (System.IO.File.Exists(seedFile)) Load(System.IO.File.ReadAllText(seedFile));
            else Load("{}");
        }

        /// <summary>Replaces the farm by the given JSON (the farm.json format) and fills what it leaves out.</summary>
        public void Load(string json)
        {
            Farm = JsonConvert.DeserializeObject<Farm>(json) ?? new Farm();
            if (Farm.Sites.Count == 0) Farm.Sites.Add(new SiteData());
            foreach (var s in Farm.Sites) Complete(s);
            if (Farm.TermStores.Count == 0)
            {
                var ts = new TermStoreData();
                var kw = new TermSetData { Name = "Keywords", IsOpenForTermCreation = true };
                ts.KeywordsTermSetId = kw.Id;
                ts.Groups.Add(new TermGroupData { Name = "System", TermSets = { kw } });
                Farm.TermStores.Add(ts);
            }
            Save();
        }

        public void Save()
        {
            var tmp = Path.Combine(_folder, "farm.json.tmp");
            System.IO.File.WriteAllText(tmp, JsonConvert.SerializeObject(Farm, Formatting.Indented));
            var target = Path.Combine(_folder, "farm.json");
            if (System.IO.File.Exists(target)) System.IO.File.Delete(target);
            System.IO.File.Move(tmp, target);
        }

        public string FilePath(string name) => Path.Combine(_folder, "files", name);

        public string WriteContent(byte[] content)
        {
            var name = Guid.NewGuid().ToString("N");
            System.IO.File.WriteAllBytes(FilePath(name), content ?? new byte[0]);
            return name;
        }

        public byte[] ReadContent(string name) => name != null && System.IO.File.Exists(FilePath(name)) ? System.IO.File.ReadAllBytes(FilePath(name)) : new byte[0];

        // ---- defaults a new site or list gets ----
        private void Complete(SiteData s)
        {
            if (s.RoleDefinitions.Count == 0)
            {
                s.RoleDefinitions.Add(new RoleDefData { Id = 1073741829, Name = "Full Control", RoleTypeKind = 5, Low = uint.MaxValue, High = uint.MaxValue, Order = 1 });
                s.RoleDefinitions.Add(new RoleDefData { Id = 1073741828, Name = "Design", RoleTypeKind = 4, Low = 0x7FFFFFFF, High = 0x3E, Order = 32 });
                s.RoleDefinitions.Add(new RoleDefData { Id = 1073741830, Name = "Edit", RoleTypeKind = 6, Low = 0x3F, High = 0x432, Order = 48 });
                s.RoleDefinitions.Add(new RoleDefData { Id = 1073741827, Name = "Contribute", RoleTypeKind = 3, Low = 0x1BF, High = 0x432, Order = 64 });
                s.RoleDefinitions.Add(new RoleDefData { Id = 1073741826, Name = "Read", RoleTypeKind = 2, Low = 0x10021, High = 0x32, Order = 128 });
            }
            if (!s.Users.Any()) s.Users.Add(new UserData { Id = 1, LoginName = "i:0#.w|standin\\admin", Title = "Administrator", Email = "admin@standin.local", IsSiteAdmin = true });
            if (!s.Groups.Any())
            {
                var t = s.RootWeb.Title;
                s.Groups.Add(new GroupData { Id = 3, Title = t + " Owners", OwnerId = 3, Members = { 1 } });
                s.Groups.Add(new GroupData { Id = 4, Title = t + " Visitors", OwnerId = 3 });
                s.Groups.Add(new GroupData { Id = 5, Title = t + " Members", OwnerId = 3 });
            }
            if (!s.RootWeb.HasUniqueRoleAssignments)
            {
                s.RootWeb.HasUniqueRoleAssignments = true;
                if (s.RootWeb.RoleAssignments.Count == 0)
                {
                    s.RootWeb.RoleAssignments.Add(new RoleAssignmentData { PrincipalId = 3, RoleDefinitionIds = { 1073741829 } });
                    s.RootWeb.RoleAssignments.Add(new RoleAssignmentData { PrincipalId = 4, RoleDefinitionIds = { 1073741826 } });
                    s.RootWeb.RoleAssignments.Add(new RoleAssignmentData { PrincipalId = 5, RoleDefinitionIds = { 1073741827 } });
                }
            }
            if (s.RootWeb.Fields.Count == 0) s.RootWeb.Fields.AddRange(BaseFields());
            if (s.RootWeb.ContentTypes.Count == 0)
            {
                s.RootWeb.ContentTypes.Add(new ContentTypeData { Id = "0x01", Name = "Item", Group = "List Content Types", FieldLinks = { TitleId } });
                s.RootWeb.ContentTypes.Add(new ContentTypeData { Id = "0x0101", Name = "Document", Group = "Document Content Types", FieldLinks = { FileLeafRefId, TitleId } });
                s.RootWeb.ContentTypes.Add(new ContentTypeData { Id = "0x0120", Name = "Folder", Group = "Folder Content Types", FieldLinks = { TitleId } });
            }
            if (s.RootWeb.Lists.Count == 0) AddList(s.RootWeb, "Documents", "Shared Documents", 101);
            CompleteWeb(s.RootWeb, s.RootWeb.ServerRelativeUrl);
            s.NextPrincipalId = Math.Max(s.NextPrincipalId, s.Users.Select(u => u.Id).Concat(s.Groups.Select(g => g.Id)).DefaultIfEmpty(0).Max() + 1);
        }

        private void CompleteWeb(WebData w, string url)
        {
            w.ServerRelativeUrl = url;
            foreach (var l in w.Lists)
            {
                if (string.IsNullOrEmpty(l.RootFolderUrl)) l.RootFolderUrl = Combine(url, (l.BaseType == 1 ? "" : "Lists/") + l.Title.Replace(" ", ""));
                else if (!l.RootFolderUrl.StartsWith("/")) l.RootFolderUrl = Combine(url, l.RootFolderUrl);
                CompleteList(l);
            }
            foreach (var sub in w.Webs)
            {
                var leaf = sub.ServerRelativeUrl?.TrimEnd('/').Split('/').Last();
                CompleteWeb(sub, Combine(url, string.IsNullOrEmpty(leaf) ? sub.Title.Replace(" ", "") : leaf));
            }
        }

        public void CompleteList(ListData l)
        {
            if (l.Fields.Count == 0) l.Fields.AddRange(BaseFields().Select(f => { f.FromBaseType = true; return f; }));
            if (l.ContentTypes.Count == 0)
                l.ContentTypes.Add(l.BaseType == 1
                    ? new ContentTypeData { Id = "0x0101" + Guid.NewGuid().ToString("N").ToUpper().Substring(0, 4) + "00", Name = "Document", FieldLinks = { FileLeafRefId, TitleId } }
                    : new ContentTypeData { Id = "0x0100" + Guid.NewGuid().ToString("N").ToUpper(), Name = "Item", FieldLinks = { TitleId } });
            if (!l.ContentTypes.Any(c => c.Id.StartsWith("0x0120"))) l.ContentTypes.Add(new ContentTypeData { Id = "0x0120" + Guid.NewGuid().ToString("N").ToUpper().Substring(0, 4), Name = "Folder", Hidden = true });
            if (l.Views.Count == 0)
                l.Views.Add(new ViewData { Title = l.BaseType == 1 ? "All Documents" : "All Items", DefaultView = true, ViewFields = l.BaseType == 1 ? new List<string> { "DocIcon", "LinkFilename", "Modified", "Editor" } : new List<string> { "LinkTitle" } });
            foreach (var v in l.Views)
                if (string.IsNullOrEmpty(v.ServerRelativeUrl)) v.ServerRelativeUrl = l.RootFolderUrl + (l.BaseType == 1 ? "/Forms/" : "/") + v.Title.Replace(" ", "") + ".aspx";
            foreach (var it in l.Items) CompleteItem(l, it);
            l.NextItemId = Math.Max(l.NextItemId, l.Items.Select(i => i.Id).DefaultIfEmpty(0).Max() + 1);
        }

        public void CompleteItem(ListData l, ItemData it)
        {
            if (it.Id == 0) it.Id = l.NextItemId++;
            var v = it.Values;
            if (!v.ContainsKey("FSObjType")) v["FSObjType"] = 0;
            var dir = it.DirRef ?? l.RootFolderUrl;
            if (!v.ContainsKey("FileLeafRef")) v["FileLeafRef"] = l.BaseType == 1 || it.IsFolder ? (v.TryGetValue("Title", out var t) ? t?.ToString() : "Item" + it.Id) : it.Id + "_.000";
            v["FileDirRef"] = dir;
            v["FileRef"] = dir.TrimEnd('/') + "/" + it.LeafName;
            if (!v.ContainsKey("Title") && l.BaseType == 1 && !it.IsFolder) v["Title"] = null;
            if (!v.ContainsKey("ContentTypeId")) v["ContentTypeId"] = (it.IsFolder ? l.ContentTypes.First(c => c.Id.StartsWith("0x0120")) : l.ContentTypes.First()).Id;
            if (!v.ContainsKey("Created")) v["Created"] = DateTime.UtcNow;
            if (!v.ContainsKey("Modified")) v["Modified"] = v["Created"];
            if (!v.ContainsKey("Author")) v["Author"] = 1;
            if (!v.ContainsKey("Editor")) v["Editor"] = v["Author"];
            if (it.Versions.Count == 0 && !it.IsFolder)
                it.Versions.Add(new VersionData { VersionId = 512, Label = "1.0", Created = ToDate(v["Modified"]), CreatedBy = Convert.ToInt32(v["Editor"]), ContentFile = it.ContentFile, Size = it.Size, Values = new Dictionary<string, object>(v) });
            v["_UIVersionString"] = it.IsFolder ? "1.0" : it.Versions.Last().Label;
            v["ID"] = it.Id;
            v["UniqueId"] = it.UniqueId;
        }

        public static DateTime ToDate(object o) => o is DateTime d ? d : DateTime.Parse(o?.ToString() ?? DateTime.UtcNow.ToString("o"), null, System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal);

        public static readonly Guid TitleId = new Guid("fa564e0f-0c70-4ab9-b863-0177e6ddd247");
        public static readonly Guid FileLeafRefId = new Guid("8553196d-ec8d-4564-9861-3dbe931050c8");

        public static IEnumerable<FieldData> BaseFields()
        {
            FieldData F(string id, string name, string title, string type, bool hidden = false, bool ro = false) =>
                new FieldData { Id = new Guid(id), InternalName = name, StaticName = name, Title = title, TypeAsString = type, Hidden = hidden, ReadOnlyField = ro, Group = "_Hidden", SchemaXml = "<Field Type=\"" + type + "\" SourceID=\"http://schemas.microsoft.com/sharepoint/v3\" />" };
            yield return F("1d22ea11-1e32-424e-89ab-9fedbadb6ce1", "ID", "ID", "Counter", ro: true);
            yield return F(TitleId.ToString(), "Title", "Title", "Text");
            yield return F("8553196d-ec8d-4564-9861-3dbe931050c8", "FileLeafRef", "Name", "File");
            yield return F("94f89715-e097-4e8b-ba79-ea02aa8b7adb", "FileRef", "URL Path", "Lookup", true, true);
            yield return F("56605df6-8fa1-47e4-a04c-5b384d59609f", "FileDirRef", "Path", "Lookup", true, true);
            yield return F("30bb605f-5bae-48fe-b4e3-1f81d9772af9", "FSObjType", "Item Type", "Lookup", true, true);
            yield return F("03e45e84-1992-4d42-9116-26f756012634", "ContentTypeId", "Content Type ID", "ContentTypeId", true, true);
            yield return F("c042a256-787d-4a6f-8a8a-cf6ab767f12d", "ContentType", "Content Type", "Computed");
            yield return F("8c06beca-0777-48f7-91c7-6da68bc07b69", "Created", "Created", "DateTime", ro: true);
            yield return F("28cf69c5-fa48-462a-b5cd-27b6f9d2bd5f", "Modified", "Modified", "DateTime", ro: true);
            yield return F("1df5e554-ec7e-46a6-901d-d85a3881cb18", "Author", "Created By", "User", ro: true);
            yield return F("d31655d1-1d5b-4511-95a1-7a09e9b75bf2", "Editor", "Modified By", "User", ro: true);
            yield return F("dce8262a-3ae9-45aa-aab4-83bd75fb738a", "_UIVersionString", "Version", "Text", ro: true);
            yield return F("4b7403de-8d94-43e8-9f0f-137a3e298126", "UniqueId", "Unique Id", "Lookup", true, true);
            yield return F("67df98f4-9dec-48ff-a553-29bece9c5bf4", "Attachments", "Attachments", "Attachments");
        }

        // ---- look-ups ----
        public static string Combine(string a, string b) => (a ?? "").TrimEnd('/') + "/" + (b ?? "").TrimStart('/');

        public IEnumerable<(SiteData site, WebData web)> AllWebs()
        {
            foreach (var s in Farm.Sites) foreach (var w in Walk(s.RootWeb)) yield return (s, w);
        }

        public static IEnumerable<WebData> Walk(WebData w) { yield return w; foreach (var c in w.Webs) foreach (var d in Walk(c)) yield return d; }

        /// <summary>The deepest web whose URL starts the given server-relative path.</summary>
        public (SiteData site, WebData web) FindWeb(string path)
        {
            path = "/" + (path ?? "").Trim('/');
            (SiteData, WebData) best = (null, null); int len = -1;
            foreach (var (s, w) in AllWebs())
            {
                var u = w.ServerRelativeUrl.TrimEnd('/');
                if ((path.Equals(u, StringComparison.OrdinalIgnoreCase) || path.StartsWith(u + "/", StringComparison.OrdinalIgnoreCase) || u == "") && u.Length > len) { best = (s, w); len = u.Length; }
            }
            return best;
        }

        public WebData ParentOf(WebData web) => AllWebs().Select(x => x.web).FirstOrDefault(w => w.Webs.Contains(web));
        public SiteData SiteOf(WebData web) => AllWebs().FirstOrDefault(x => x.web == web).site;
        public WebData WebOf(ListData list) => AllWebs().Select(x => x.web).FirstOrDefault(w => w.Lists.Contains(list));

        public (WebData web, ListData list, ItemData item) FindByUrl(string serverRelativeUrl)
        {
            foreach (var (s, w) in AllWebs())
                foreach (var l in w.Lists)
                {
                    if (string.Equals(l.RootFolderUrl, serverRelativeUrl?.TrimEnd('/'), StringComparison.OrdinalIgnoreCase)) return (w, l, null);
                    var it = l.Items.FirstOrDefault(i => string.Equals(i.FileRef, serverRelativeUrl, StringComparison.OrdinalIgnoreCase));
                    if (it != null) return (w, l, it);
                }
            return (null, null, null);
        }

        public IEnumerable<object> Principals(SiteData s) => s.Users.Cast<object>().Concat(s.Groups);

        public UserData EnsureUser(SiteData s, string login)
        {
            var u = FindUser(s, login);
            if (u != null) return u;
            var name = login.Contains("|") ? login.Substring(login.LastIndexOf('|') + 1) : login;
            var shortName = name.Contains("\\") ? name.Substring(name.IndexOf('\\') + 1) : name.Contains("@") ? name.Substring(0, name.IndexOf('@')) : name;
            u = new UserData { Id = s.NextPrincipalId++, LoginName = login.Contains("|") ? login : (name.Contains("@") ? "i:0#.f|membership|" + name : "i:0#.w|" + name), Title = shortName, Email = name.Contains("@") ? name : "" };
            s.Users.Add(u);
            return u;
        }

        public UserData FindUser(SiteData s, string login)
        {
            if (string.IsNullOrEmpty(login)) return null;
            string Tail(string x) => x.Contains("|") ? x.Substring(x.LastIndexOf('|') + 1) : x;
            return s.Users.FirstOrDefault(u => string.Equals(u.LoginName, login, StringComparison.OrdinalIgnoreCase) || string.Equals(Tail(u.LoginName), Tail(login), StringComparison.OrdinalIgnoreCase) || string.Equals(u.Email, login, StringComparison.OrdinalIgnoreCase));
        }

        public ListData AddList(WebData web, string title, string url, int template)
        {
            var l = new ListData { Title = title, BaseTemplate = template, RootFolderUrl = Combine(web.ServerRelativeUrl, string.IsNullOrEmpty(url) ? (template == 101 ? "" : "Lists/") + title.Replace(" ", "") : url) };
            l.EnableVersioning = template == 101;
            CompleteList(l);
            web.Lists.Add(l);
            return l;
        }

        /// <summary>The role assignments that hold for an object: its own, else its parent's.</summary>
        public SecurableData EffectiveSecurable(WebData web, ListData list, ItemData item)
        {
            if (item != null && item.HasUniqueRoleAssignments) return item;
            if (list != null && list.HasUniqueRoleAssignments) return list;
            for (var w = web; w != null; w = ParentOf(w)) if (w.HasUniqueRoleAssignments) return w;
            return web;
        }

        public void BreakInheritance(SecurableData target, SecurableData inherited, bool copy)
        {
            if (target.HasUniqueRoleAssignments) return;
            target.HasUniqueRoleAssignments = true;
            target.RoleAssignments = copy ? inherited.RoleAssignments.Select(r => new RoleAssignmentData { PrincipalId = r.PrincipalId, RoleDefinitionIds = r.RoleDefinitionIds.ToList() }).ToList() : new List<RoleAssignmentData>();
        }
    }
}
