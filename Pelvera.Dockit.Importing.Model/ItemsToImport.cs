using System.Data;
using System.IO;
using System.Linq;
using System.Xml.Serialization;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// The folders and files a task imports, one row each, kept in the task's content file
    /// (<see cref="ContentFileName"/>, a comma-separated file).
    /// </summary>
    public class ItemsToImport
    {
        static readonly string[] ColumnNames = { "Parent", "SourcePath", "TargetPath", "IsFolder", "CreateTopLevelFolder", "TraversalOption", "ContentType", "Title", "Description", "Keywords", "Properties" };

        public ItemsToImport()
        {
            ContentTable = new DataTable("ItemsToImport");
            foreach (string name in ColumnNames) { ContentTable.Columns.Add(name); }
        }

        public string ContentFileName { get; set; } = string.Empty;

        [XmlIgnore]
        public DataTable ContentTable { get; private set; }

        /// <summary>Adds one item and counts it in <paramref name="itemsCount"/>.</summary>
        public void Add(object parent, string sourcePath, string targetPath, bool isFolder, string createTopLevelFolder,
            string traversalOption, string contentType, ref long itemsCount, string title, string description, string keywords, object properties)
        {
            ContentTable.Rows.Add(parent, sourcePath, targetPath, isFolder, createTopLevelFolder, traversalOption, contentType, title, description, keywords, properties);
            itemsCount++;
        }

        /// <summary>Writes the items to the content file.</summary>
        public void Save()
        {
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(ContentFileName)));
            using (StreamWriter writer = new StreamWriter(ContentFileName))
            {
                writer.WriteLine(string.Join(",", ColumnNames));
                foreach (DataRow row in ContentTable.Rows)
                {
                    writer.WriteLine(string.Join(",", row.ItemArray.Select(v => Quote(v == null ? string.Empty : v.ToString()))));
                }
            }
        }

        static string Quote(string value)
        {
            return value.IndexOfAny(new[] { ',', '"' }) < 0 ? value : "\"" + value.Replace("\"", "\"\"") + "\"";
        }
    }
}
