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

        // The items page reads a saved job's items back by these names: the source path and the
        // traversal under their own names, then the target list and the counts, which start at nought.
        static readonly string[] CountColumnNames = { "Items", "New_Items", "Updated_Items", "Outside_Date_Ranges", "Added_Items_Count", "Updated_Items_Count", "TotalJonExportCount" };

        public ItemsToImport()
        {
            ContentTable = new DataTable("ItemsToImport");
            foreach (string name in ColumnNames) { ContentTable.Columns.Add(name); }
            ContentTable.Columns.Add("FilePath", typeof(string), "SourcePath");
            ContentTable.Columns.Add("FolderTraversalOption", typeof(string), "TraversalOption");
            ContentTable.Columns.Add("ContainingListID").DefaultValue = string.Empty;
            ContentTable.Columns.Add("ContainingListIDCustomSite").DefaultValue = string.Empty;
            foreach (string name in CountColumnNames) { ContentTable.Columns.Add(name).DefaultValue = "0"; }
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
                    writer.WriteLine(string.Join(",", ColumnNames.Select(c => Quote(row[c].ToString()))));
                }
            }
        }

        /// <summary>Reads the items of a saved job back from its content file, when there is one.</summary>
        public void Load()
        {
            if (!File.Exists(ContentFileName)) { return; }
            foreach (DataRow row in CsvPageReader.ReadPage(ContentFileName, 0, int.MaxValue).Rows)
            {
                ContentTable.Rows.Add(ColumnNames.Select(c => (object)row[c]).ToArray());
            }
        }

        static string Quote(string value)
        {
            return value.IndexOfAny(new[] { ',', '"' }) < 0 ? value : "\"" + value.Replace("\"", "\"\"") + "\"";
        }
    }
}
