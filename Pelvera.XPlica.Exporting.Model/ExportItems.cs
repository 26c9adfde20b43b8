using System;
using System.Data;
using System.Linq;

namespace Pelvera.XPlica.Exporting.Model
{
    /// <summary>
    /// The sites, lists and folders a job copies, one row each (source and target URL, object type
    /// and the options chosen for it), saved with the task.
    /// </summary>
    public class ExportItems : IDataFilePageable
    {
        public ExportItems()
        {
            ContentTable = new DataTable("ExportItems");
            foreach (string name in new[] { "SourceUrl", "TargetUrl", "TraversalOptions", "ExistingOption", "ListOption", "SiteTemplateCode", "SourceTemplate", "TargetTemplate", "Remarks" })
            {
                ContentTable.Columns.Add(name, typeof(string)).DefaultValue = string.Empty;
            }
            ContentTable.Columns.Add("ObjectType", typeof(int)).DefaultValue = 0;
            foreach (string name in new[] { "CreateRootFolder", "CreateUnavailableFolder", "ApplyAll", "ReplaceExisting", "CreateSubSite", "SiteOption", "UserOption", "PermissionOption" })
            {
                ContentTable.Columns.Add(name, typeof(bool)).DefaultValue = false;
            }
        }

        public DataTable ContentTable { get; set; }

        /// <summary>The batch file the rows are read from.</summary>
        [System.Xml.Serialization.XmlIgnore]
        public string FileName { get; set; } = string.Empty;

        public void ReadPage(int startIndex, int count)
        {
            ContentTable = Pelvera.Dockit.Importing.Model.CsvPageReader.ReadPage(FileName, startIndex, count);
        }

        /// <summary>The row of that source and target, or null.</summary>
        public DataRow Find(string sourceUrl, string targetUrl)
        {
            return ContentTable.Rows.Cast<DataRow>().FirstOrDefault(r => r.RowState != DataRowState.Deleted
                && string.Equals((string)r["SourceUrl"], sourceUrl, StringComparison.OrdinalIgnoreCase)
                && string.Equals((string)r["TargetUrl"], targetUrl, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>Sets the traversal options of that source and target, adding its row when new.</summary>
        public void Update(string sourceUrl, string targetUrl, string traversalOptions, bool applyAll)
        {
            DataRow row = Find(sourceUrl, targetUrl);
            if (row == null)
            {
                row = ContentTable.NewRow();
                row["SourceUrl"] = sourceUrl;
                row["TargetUrl"] = targetUrl;
                ContentTable.Rows.Add(row);
            }
            row["TraversalOptions"] = traversalOptions;
            row["ApplyAll"] = applyAll;
        }
    }
}
