using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>Reads a comma-separated content or metadata file a page of records at a time.</summary>
    public static class CsvPageReader
    {
        public static int CountRecords(string path)
        {
            return File.Exists(path) ? System.Math.Max(0, File.ReadLines(path).Count() - 1) : 0;
        }

        public static DataTable ReadPage(string path, int startIndex, int count)
        {
            DataTable table = new DataTable();
            if (!File.Exists(path)) { return table; }
            IEnumerable<string> lines = File.ReadLines(path);
            foreach (string header in Split(lines.First())) { table.Columns.Add(header); }
            foreach (string line in lines.Skip(1 + startIndex).Take(count))
            {
                table.Rows.Add(Split(line).Take(table.Columns.Count).ToArray());
            }
            return table;
        }

        /// <summary>Splits one CSV line; quoted fields may hold commas and doubled quotes.</summary>
        public static List<string> Split(string line)
        {
            List<string> fields = new List<string>();
            System.Text.StringBuilder field = new System.Text.StringBuilder();
            bool quoted = false;
            for (int i = 0; i < line.Length; i++)
            {
                char c = line[i];
                if (quoted && c == '"' && i + 1 < line.Length && line[i + 1] == '"') { field.Append('"'); i++; }
                else if (c == '"') { quoted = !quoted; }
                else if (c == ',' && !quoted) { fields.Add(field.ToString()); field.Clear(); }
                else { field.Append(c); }
            }
            fields.Add(field.ToString());
            return fields;
        }
    }
}
