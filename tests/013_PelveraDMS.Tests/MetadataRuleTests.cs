using System.IO;
using System.Linq;
using Xunit;

namespace Pelvera.DMS.Tests
{
    public class MetadataRuleTests : DataFolderTest
    {
        // A quoted field keeps a doubled quote as one quote; an unquoted line is split and each value trimmed.
        [Theory]
        [InlineData("a.doc,\"say \"\"hi\"\" now\",x", new[] { "a.doc", "say \"hi\" now", "x" })]
        [InlineData("\"say \"\"hi\"\"\",x", new[] { "say \"hi\"", "x" })]
        [InlineData(" a.doc , Alpha ,ann", new[] { "a.doc", "Alpha", "ann" })]
        public void LineIsSplitIntoFields(string line, string[] fields)
        {
            Assert.Equal(fields, FileInfoFetcher.GetEntityValues(line));
        }

        // A metadata file is refused when it is missing, an Access database or empty; each refusal says why.
        [Theory]
        [InlineData("none.csv", null, "File not found.")]
        [InlineData("meta.mdb", "x", "Unsupported file format. Please select a valid metadata file.")]
        [InlineData("empty.csv", "", "Metadata file is empty. Please select a valid metadata file.")]
        public void BadMetadataFileIsRefused(string name, string content, string message)
        {
            Directory.CreateDirectory(Folder);
            FileInfoFetcher.MetadataFile = Path.Combine(Folder, name);
            if (content != null) File.WriteAllText(FileInfoFetcher.MetadataFile, content);

            Assert.Equal(message, Assert.Throws<System.Exception>(() => FileInfoFetcher.IsValidMetadataTable()).Message);
        }

        // A good file gives its header as columns, entities decoded, and counts its rows without the header.
        [Fact]
        public void GoodMetadataFileGivesColumnsAndRowCount()
        {
            Directory.CreateDirectory(Folder);
            FileInfoFetcher.MetadataFile = Path.Combine(Folder, "meta.csv");
            File.WriteAllLines(FileInfoFetcher.MetadataFile, new[] { "Path,Terms &amp; Notes", "a.doc,x", "b.doc,y" });

            Assert.True(FileInfoFetcher.IsValidMetadataTable());
            Assert.Equal(new[] { "Path", "Terms & Notes" }, FileInfoFetcher.ExtractedMetadataTable().Columns.Cast<System.Data.DataColumn>().Select(c => c.ColumnName));
            Assert.Equal(2, FileInfoFetcher.TotalReordCount);
        }
    }
}
