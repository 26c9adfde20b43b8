/*
 * Reads one XML element describing a web template into six readonly string fields. Each field
 * comes from the child element with the same name, selected with
 * SPOnlineClaimsContext.DefaultNamespaces and passed through EnsureAvailability before its text is
 * read. No value is turned into a number or a bool, so every value is kept as text.
 */
using Pelvera.DocKIT.Core.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public class WebTemplateInfo
    {
        public readonly string Description;

        public readonly string DisplayCategory;

        public readonly string Id;

        public readonly string ImageUrl;

        public readonly string Name;

        public readonly string Title;

        public WebTemplateInfo(System.Xml.XPath.XPathNavigator template)
        {
            // Id stays a string, unlike the int and bool fields of ListTemplateInfo, so its format
            // is not checked here. The lookups do not move template, so they can run in any order.
            this.Id = template.SelectSingleNode("Id", SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability("Web template Id is not available.").GetNodeValueOrEmpty();
            this.Description = template.SelectSingleNode("Description", SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability("Web template Description is not available.").GetNodeValueOrEmpty();
            this.DisplayCategory = template.SelectSingleNode("DisplayCategory", SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability("Web template DisplayCategory is not available.").GetNodeValueOrEmpty();
            this.ImageUrl = template.SelectSingleNode("ImageUrl", SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability("Web template ImageUrl is not available.").GetNodeValueOrEmpty();
            this.Name = template.SelectSingleNode("Name", SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability("Web template Name is not available.").GetNodeValueOrEmpty();
            this.Title = template.SelectSingleNode("Title", SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability("Web template Title is not available.").GetNodeValueOrEmpty();
        }
    }
}
