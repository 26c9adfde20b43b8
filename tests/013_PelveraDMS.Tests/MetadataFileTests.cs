using System.IO;
using System.Linq;
using Xunit;

namespace Pelvera.DMS.Tests
{
    public class MetadataFileTests : DataFolderTest
    {
        // J013-2: a metadata CSV is read a page at a time, its first line naming the columns.
        [Fact]
        public void CsvIsReadPageByPage()
        {
            Directory.CreateDirectory(Folder);
            string file = Path.Combine(Folder, "metadata.csv");
            File.WriteAllLines(file, new[] { "Path,Title,Owner", "a.doc,Alpha,ann", "b.doc,\"Beta, second\",bob", "c.doc,Gamma,cid", "d.doc,Delta,dan" });
            FileInfoFetcher.MetadataFile = file;

            FileInfoFetcher.ReadMetadataFileAsPage(0, 2);
            var page = FileInfoFetcher.ExtractedMetadataTable();
            Assert.Equal(new[] { "Path", "Title", "Owner" }, page.Columns.Cast<System.Data.DataColumn>().Select(c => c.ColumnName));
            Assert.Equal(new[] { "a.doc", "b.doc" }, page.Rows.Cast<System.Data.DataRow>().Select(r => (string)r["Path"]));
            Assert.Equal("Beta, second", page.Rows[1]["Title"]);

            FileInfoFetcher.ReadMetadataFileAsPage(2, 2);
            Assert.Equal(new[] { "c.doc", "d.doc" }, FileInfoFetcher.ExtractedMetadataTable().Rows.Cast<System.Data.DataRow>().Select(r => (string)r["Path"]));
        }

        // A metadata file that is not there is reported.
        [Fact]
        public void MissingFileIsReported()
        {
            FileInfoFetcher.MetadataFile = Path.Combine(Folder, "none.csv");
            Assert.Throws<System.Exception>(() => FileInfoFetcher.ReadMetadataFileAsPage(0, 2));
        }
    }
}
