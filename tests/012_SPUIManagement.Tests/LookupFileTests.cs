using System.IO;
using Pelvera.XPlica.Exporting.Model;
using Xunit;

namespace SPUIManagement.Tests
{
    public class LookupFileTests : DataFolderTest
    {
        // The data file viewer pages through the job's lookup file; a page starts after
        // the rows before it and a quoted comma stays in its field.
        [Fact]
        public void LookupFileIsReadAPageAtATime()
        {
            Directory.CreateDirectory(Folder);
            string file = Path.Combine(Folder, "lookup.csv");
            File.WriteAllLines(file, new[] { "Source,Target", "a,1", "\"b,c\",2", "d,3" });
            IDataFilePageable lookup = new TaskSettings("Sites B", "SharePointOnline").Lookup;
            lookup.FileName = file;

            lookup.ReadPage(1, 1);

            Assert.Equal(new[] { "Source", "Target" }, new[] { lookup.ContentTable.Columns[0].ColumnName, lookup.ContentTable.Columns[1].ColumnName });
            Assert.Equal(1, lookup.ContentTable.Rows.Count);
            Assert.Equal("b,c", lookup.ContentTable.Rows[0]["Source"]);
        }
    }
}
