using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Xml;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Utilities.ListManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.SharePoint.Core
{
    public class SPOrganizerSettings
    {
        public Dictionary<string, string> ConnectionSettings;
        public NetworkCredential Credentials;
    }

    /// <summary>
    /// The export of a SharePoint 2007 or 2010 list: connects with the settings' credentials, finds
    /// the list the address points into through the Lists web service, and keeps what the export writes.
    /// </summary>
    public class SPOrganizer
    {
        private readonly Data _data = new Data();
        private SPOrganizerSettings _settings;
        private ListCache _list;

        public void Connect(SPOrganizerSettings settings)
        {
            _settings = settings;
        }

        /// <summary>
        /// True when the list that url points into is found. Older servers sign in with the
        /// credentials whatever the mode, so the mode and provider only name the server kind.
        /// </summary>
        public bool ConnectSourceSharePoint(string url, StsProvider provider, SPAuthenticationMode mode, string tempFolderPath)
        {
            ICredentials credentials = _settings != null && _settings.Credentials != null ? _settings.Credentials : CredentialCache.DefaultCredentials;
            SPClaimsContext context = SPClaimsContext.CreateContextAsync(url, credentials).Result;
            _list = ListCache.Open(context, url, _data);
            return _list != null;
        }

        public ListCache GetList()
        {
            return _list;
        }

        public ListCache List()
        {
            return _list;
        }

        public Data Data()
        {
            return _data;
        }
    }

    /// <summary>A metadata file the export writes: a header of display names, then rows keyed by internal name.</summary>
    public interface IMetadataWriter
    {
        void Open(string sheetName, List<string> fields, List<string> displayFields);
        void WriteRows(Dictionary<string, Dictionary<string, string>> rows);
        void Close();
    }

    /// <summary>
    /// What a legacy export writes: the chosen fields and their column types, the target file and
    /// sheet, and whether every version gets a row (alldetails).
    /// </summary>
    public class Data
    {
        public System.Collections.Generic.List<Field> fields = new System.Collections.Generic.List<Field>();
        public Dictionary<string, string> dictfieldtypes = new Dictionary<string, string>();
        public bool alldetails;
        public string sheetname;
        public string filepath;
        public IMetadataWriter writer;
        public CultureInfo OutputCultureInfo;

        /// <summary>Replaces any file at filepath with a new one holding the header of the chosen fields.</summary>
        public void overwrite()
        {
            if (File.Exists(filepath))
            {
                File.Delete(filepath);
            }
            List<Field> chosen = fields.Where(f => f != null).ToList();
            writer.Open(sheetname, chosen.Select(f => f.InternalName()).ToList(), chosen.Select(f => f.getDisplayName()).ToList());
        }

        public void close()
        {
            if (writer != null)
            {
                writer.Close();
            }
        }

        public abstract class List
        {
            public abstract Guid ID();
            public abstract string Title();
            public abstract IEnumerable<Field> Fields();
        }

        /// <summary>One field of a list, from its schema in the Lists web service's answer.</summary>
        public class Field
        {
            private readonly XmlElement _schema;

            internal Field(XmlElement schema)
            {
                _schema = schema;
            }

            public bool Hidden()
            {
                return string.Equals(_schema.GetAttribute("Hidden"), "TRUE", StringComparison.OrdinalIgnoreCase);
            }

            public string InternalName()
            {
                return _schema.GetAttribute("Name");
            }

            public string Type()
            {
                return _schema.GetAttribute("Type");
            }

            public string getDisplayName()
            {
                return _schema.GetAttribute("DisplayName");
            }
        }
    }

    /// <summary>A list of a SharePoint 2007 or 2010 site, read through the Lists web service.</summary>
    public class ListCache : Data.List
    {
        public enum Version
        {
            current,
            all
        }

        private readonly SPClaimsContext _context;
        private readonly string _webUrl;
        private readonly Data _data;
        private readonly Guid _id;
        private readonly string _title;
        private readonly List<Data.Field> _fields;

        private ListCache(SPClaimsContext context, string webUrl, Data data, XmlNode list)
        {
            _context = context;
            _webUrl = webUrl;
            _data = data;
            _id = new Guid(list.Attributes["ID"].Value);
            _title = list.Attributes["Title"].Value;
            _fields = list.ChildNodes.OfType<XmlElement>().Where(e => e.LocalName == "Fields")
                .SelectMany(e => e.ChildNodes.OfType<XmlElement>()).Select(e => new Data.Field(e)).ToList();
        }

        /// <summary>The list whose root folder holds url, or null when the site has none.</summary>
        internal static ListCache Open(SPClaimsContext context, string url, Data data)
        {
            string webUrl = context.Web.Url.TrimEnd('/');
            string path = Uri.UnescapeDataString(new Uri(url).AbsolutePath).TrimEnd('/') + "/";
            using (Lists lists = Service(context, webUrl))
            {
                XmlElement found = null;
                string foundRoot = null;
                foreach (XmlElement list in lists.GetListCollection().ChildNodes.OfType<XmlElement>())
                {
                    string root = RootFolder(list);
                    if (path.StartsWith(root + "/", StringComparison.OrdinalIgnoreCase) && (foundRoot == null || root.Length > foundRoot.Length))
                    {
                        found = list;
                        foundRoot = root;
                    }
                }
                return found == null ? null : new ListCache(context, webUrl, data, lists.GetList(found.GetAttribute("ID")));
            }
        }

        private static string RootFolder(XmlElement list)
        {
            string root = list.GetAttribute("RootFolder");
            if (string.IsNullOrEmpty(root))
            {
                // Older servers give only the default view's page, which lies in the list's folder
                // (under Forms for a library).
                root = list.GetAttribute("DefaultViewUrl");
                root = root.Substring(0, Math.Max(0, root.LastIndexOf('/')));
                if (root.EndsWith("/Forms", StringComparison.OrdinalIgnoreCase))
                {
                    root = root.Substring(0, root.Length - 6);
                }
            }
            return Uri.UnescapeDataString(root).TrimEnd('/');
        }

        private static Lists Service(SPClaimsContext context, string webUrl)
        {
            return new Lists(context) { Url = webUrl + "/_vti_bin/Lists.asmx" };
        }

        public override Guid ID()
        {
            return _id;
        }

        public override string Title()
        {
            return _title;
        }

        public override IEnumerable<Data.Field> Fields()
        {
            return _fields;
        }

        public Data.Field Field(string internalName)
        {
            return _fields.FirstOrDefault(f => f.InternalName() == internalName);
        }

        /// <summary>
        /// Writes one row per item, or one per version of each item when every version is asked
        /// for, through the data's writer. A column of type Special holds the item's path under
        /// the site, its folders joined with separator.
        /// </summary>
        public void ExportMetadata(string separator, string siteUrl, Version version, string tempFolderPath)
        {
            List<Data.Field> chosen = _data.fields.Where(f => f != null).ToList();
            bool everyVersion = _data.alldetails || version == Version.all;
            string webPath = new Uri(_webUrl).AbsolutePath.TrimEnd('/');
            XmlDocument doc = new XmlDocument();
            XmlElement viewFields = doc.CreateElement("ViewFields");
            foreach (string name in chosen.Select(f => f.InternalName()).Concat(new[] { "ID", "FileRef" }).Distinct())
            {
                XmlElement fieldRef = doc.CreateElement("FieldRef");
                fieldRef.SetAttribute("Name", name);
                viewFields.AppendChild(fieldRef);
            }
            using (Lists lists = Service(_context, _webUrl))
            {
                string position = null;
                do
                {
                    XmlElement options = doc.CreateElement("QueryOptions");
                    options.InnerXml = "<ViewAttributes Scope=\"RecursiveAll\" />";
                    if (position != null)
                    {
                        XmlElement paging = doc.CreateElement("Paging");
                        paging.SetAttribute("ListItemCollectionPositionNext", position);
                        options.AppendChild(paging);
                    }
                    XmlNode answer = lists.GetListItems(_id.ToString("B"), "", doc.CreateElement("Query"), viewFields, "1000", options, "");
                    XmlElement rowset = answer.ChildNodes.OfType<XmlElement>().FirstOrDefault(e => e.LocalName == "data");
                    if (rowset == null)
                    {
                        break;
                    }
                    position = rowset.GetAttribute("ListItemCollectionPositionNext");
                    Dictionary<string, Dictionary<string, string>> rows = new Dictionary<string, Dictionary<string, string>>();
                    foreach (XmlElement item in rowset.ChildNodes.OfType<XmlElement>())
                    {
                        string id = item.GetAttribute("ows_ID");
                        string path = Lookup(item.GetAttribute("ows_FileRef"));
                        if (path.StartsWith(webPath.TrimStart('/'), StringComparison.OrdinalIgnoreCase))
                        {
                            path = path.Substring(webPath.TrimStart('/').Length);
                        }
                        path = path.Trim('/').Replace("/", separator);
                        if (!everyVersion)
                        {
                            rows[id] = chosen.ToDictionary(f => f.InternalName(), f => Special(f, path) ?? Text(f, item.GetAttribute("ows_" + f.InternalName())));
                            continue;
                        }
                        // Every version node also carries Modified and Editor, so those two, and
                        // the path, are taken from the other fields' answers where there are any.
                        List<Dictionary<string, string>> versions = null;
                        List<XmlElement> history = null;
                        foreach (Data.Field field in chosen.OrderBy(f => Special(f, path) != null || VersionAttributes.Contains(f.InternalName())))
                        {
                            if (versions != null && Special(field, path) != null)
                            {
                                versions.ForEach(v => v[field.InternalName()] = path);
                                continue;
                            }
                            if (history == null || !VersionAttributes.Contains(field.InternalName()))
                            {
                                history = lists.GetVersionCollection(_id.ToString("B"), id, field.InternalName()).ChildNodes.OfType<XmlElement>().ToList();
                            }
                            if (versions == null)
                            {
                                versions = history.Select(h => new Dictionary<string, string>()).ToList();
                            }
                            for (int n = 0; n < versions.Count && n < history.Count; n++)
                            {
                                versions[n][field.InternalName()] = Text(field, history[n].GetAttribute(field.InternalName()));
                            }
                        }
                        for (int n = 0; versions != null && n < versions.Count; n++)
                        {
                            rows[id + "." + n] = versions[n];
                        }
                    }
                    _data.writer.WriteRows(rows);
                }
                while (!string.IsNullOrEmpty(position));
            }
        }

        private static readonly string[] VersionAttributes = { "Modified", "Editor" };

        private string Special(Data.Field field, string path)
        {
            string type;
            return _data.dictfieldtypes.TryGetValue(field.InternalName(), out type) && type == "Special" ? path : null;
        }

        /// <summary>The value as the export shows it, by the column type the export page gave the field.</summary>
        private string Text(Data.Field field, string value)
        {
            string type;
            _data.dictfieldtypes.TryGetValue(field.InternalName(), out type);
            DateTime date;
            switch (type)
            {
                case "User":
                case "Lookup":
                    return Lookup(value);
                case "Date & Time":
                    return DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, out date) ? date.ToString(_data.OutputCultureInfo ?? CultureInfo.CurrentCulture) : value;
                default:
                    return value;
            }
        }

        /// <summary>"1;#Ann;#2;#Bob" (or "1;#Ann,#login…") becomes "Ann;Bob".</summary>
        private static string Lookup(string value)
        {
            string[] parts = (value ?? "").Split(new[] { ";#" }, StringSplitOptions.None);
            if (parts.Length < 2)
            {
                return value ?? "";
            }
            return string.Join(";", parts.Where((p, n) => n % 2 == 1).Select(p => p.Split(new[] { ",#" }, StringSplitOptions.None)[0]));
        }
    }
}
