/*
 * Turns one XML element describing a list template into an object whose twelve readonly fields are
 * set once, in the constructor, and never change afterwards. Each field comes from the child
 * element with the same name, selected with SPOnlineClaimsContext.DefaultNamespaces and passed
 * through EnsureAvailability before its value is read as text, an int or a bool.
 */
using Pelvera.DocKIT.Core.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public class ListTemplateInfo
    {
        public readonly string Description;

        public readonly string ImageUrl;

        public readonly string Name;

        public readonly int BaseType;

        public readonly string FeatureId;

        public readonly bool Hidden;

        public readonly bool Unique;

        public readonly string InternalName;

        public readonly bool IsCustomTemplate;

        public readonly int ListTemplateTypeKind;

        public readonly bool AllowsFolderCreation;

        public readonly bool OnQuickLaunch;

        /// <summary>
        /// Each SelectSingleNode call returns its own navigator and leaves template where it was,
        /// so the lookups do not depend on each other and can be reordered. The unprefixed names
        /// match direct child elements only, not elements deeper in the tree.
        /// </summary>
        public ListTemplateInfo(System.Xml.XPath.XPathNavigator template)
        {
            this.Description = template.SelectSingleNode("Description", SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability("List template Description is not available.").GetNodeValueOrEmpty();
            this.ImageUrl = template.SelectSingleNode("ImageUrl", SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability("List template ImageUrl is not available.").GetNodeValueOrEmpty();
            this.Name = template.SelectSingleNode("Name", SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability("List template Name is not available.").GetNodeValueOrEmpty();
            // ValueAsInt parses the text by XML Schema integer rules: "101" gives 101, while
            // "1.0", an empty value or a number beyond the Int32 range throws instead of falling
            // back to a default.
            this.BaseType = template.SelectSingleNode("BaseType", SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability("List template BaseType is not available.").ValueAsInt;
            this.ListTemplateTypeKind = template.SelectSingleNode("ListTemplateTypeKind", SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability("List template ListTemplateTypeKind is not available.").ValueAsInt;
            this.FeatureId = template.SelectSingleNode("FeatureId", SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability("List template FeatureId is not available.").GetNodeValueOrEmpty();
            // ValueAsBoolean accepts only "true", "false", "1" and "0", so "1" becomes true and
            // "True" throws.
            this.Hidden = template.SelectSingleNode("Hidden", SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability("List template Hidden is not available.").ValueAsBoolean;
            this.AllowsFolderCreation = template.SelectSingleNode("AllowsFolderCreation", SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability("List template AllowsFolderCreation is not available.").ValueAsBoolean;
            this.OnQuickLaunch = template.SelectSingleNode("OnQuickLaunch", SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability("List template OnQuickLaunch is not available.").ValueAsBoolean;
            this.Unique = template.SelectSingleNode("Unique", SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability("List template Unique is not available.").ValueAsBoolean;
            this.IsCustomTemplate = template.SelectSingleNode("IsCustomTemplate", SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability("List template IsCustomTemplate is not available.").ValueAsBoolean;
            this.InternalName = template.SelectSingleNode("InternalName", SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability("List template InternalName is not available.").GetNodeValueOrEmpty();
        }
    }
}
