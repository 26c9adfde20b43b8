using System.Collections.Generic;
using System.IO;
using System.Xml;
using Pelvera.DMS;

namespace Pelvera.Dockit.AllList
{
    /// <summary>
    /// The job categories: each a name and a colour, kept as Category elements (attributes Name
    /// and Color) in the category file the category dialogs write.
    /// </summary>
    public static class CategoryManager
    {
        /// <summary>The categories by name, each with its colour; empty when there is no file yet.</summary>
        public static Dictionary<string, string> DeserializeGroups()
        {
            Dictionary<string, string> groups = new Dictionary<string, string>();
            if (!File.Exists(TaskManager.CategoryFilePath)) { return groups; }
            XmlDocument document = new XmlDocument();
            document.Load(TaskManager.CategoryFilePath);
            foreach (XmlElement category in document.GetElementsByTagName("Category"))
            {
                groups[category.GetAttribute("Name")] = category.GetAttribute("Color");
            }
            return groups;
        }
    }
}
