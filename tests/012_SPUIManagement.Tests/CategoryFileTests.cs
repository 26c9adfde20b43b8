using System.IO;
using System.Xml;
using Pelvera.Dockit.AllList;
using Tasks = Pelvera.DMS.TaskManager;
using Xunit;
using FileShareNames = FSUIManagement.Dialogs.StringResource;
using SharePointNames = SPUIManagement.Properties.Resources;

namespace SPUIManagement.Tests
{
    public class CategoryFileTests : DataFolderTest
    {
        // Both wizards' category pages write the category file under their element
        // and attribute names; the task pages and the job list read each category back by name
        // with the colour it was saved with.
        [Fact]
        public void CategoriesOfBothWizardsAreReadBackWithTheirColours()
        {
            var document = new XmlDocument();
            XmlElement root = document.CreateElement(SharePointNames.Categories);
            document.AppendChild(root);
            XmlElement sharePoint = document.CreateElement(SharePointNames.Category);
            sharePoint.SetAttribute(SharePointNames.Name, "Finance");
            sharePoint.SetAttribute(SharePointNames.color, "#FF0000FF");
            root.AppendChild(sharePoint);
            XmlElement fileShare = document.CreateElement(FileShareNames.Category);
            fileShare.SetAttribute(FileShareNames.Name, "Legal");
            fileShare.SetAttribute(FileShareNames.Color, "#FFFFA500");
            root.AppendChild(fileShare);
            Directory.CreateDirectory(Tasks.ConfigFolderPath);
            document.Save(Tasks.CategoryFilePath);

            var categories = CategoryManager.DeserializeGroups();

            Assert.Equal("#FF0000FF", categories["Finance"]);
            Assert.Equal("#FFFFA500", categories["Legal"]);
        }
    }
}
