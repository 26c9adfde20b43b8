/*
 * Wraps one role definition read from an XML element as an ISPRoleDefinition. The constructor
 * copies the Name, Id, Type, Description and optional Hidden attributes into fields once, and the
 * read-only properties hand those values back unchanged. The parent web cache is kept from the
 * constructor argument, and so is its context.
 */
using System;
using System.Xml;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;
using SPRoleType = Pelvera.DocKIT.Utilities.SPRoleType;
using ISPRoleDefinition = Pelvera.DocKIT.Utilities.ISPRoleDefinition;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public class SharePointPermissionlevelInfo : ISPRoleDefinition
    {
        private Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext _context;
        private string _ID;
        private string _name;
        private string _description;
        private string _basePermissionMaskId;
        private SPRoleType _type;
        private bool _hidden;
        private SPWebCache _parentWeb;

        /// <summary>
        /// Name, Id, Type and Description must be present, because a missing attribute makes the
        /// indexer return null and reading .Value then throws. A null parentWeb also throws. Hidden
        /// is optional and stays false when it is absent. When it is present, bool.Parse accepts
        /// only true or false in any case and throws FormatException for anything else.
        /// </summary>
        public SharePointPermissionlevelInfo(SPWebCache parentWeb, XmlElement roleDefNode)
        {
            _parentWeb = parentWeb;
            _context = parentWeb.Context;
            _name = roleDefNode.Attributes["Name"].Value;
            _ID = roleDefNode.Attributes["Id"].Value;
            _type = GetRoleType(roleDefNode.Attributes["Type"].Value);
            _description = roleDefNode.Attributes["Description"].Value;
            if (roleDefNode.Attributes["Hidden"] != null)
            {
                _hidden = bool.Parse(roleDefNode.Attributes["Hidden"].Value);
            }
        }

        /// <summary>
        /// Matches the Type text case-sensitively, listing only the capitalised and all-lowercase
        /// spellings. So "READER", an unlisted type or null all give SPRoleType.None, and
        /// "CustomRoleDef" is reported as WebDesigner.
        /// </summary>
        public SPRoleType GetRoleType(string roleType)
        {
            switch (roleType)
            {
                case "CustomRoleDef":
                case "WebDesigner": return SPRoleType.WebDesigner;

                case "Administrator":
                case "administrator": return SPRoleType.Administrator;

                case "Guest":
                case "guest": return SPRoleType.Guest;

                case "Contributor":
                case "contributor": return SPRoleType.Contributor;

                case "Reader":
                case "reader": return SPRoleType.Reader;

                default: return SPRoleType.None;
            }
        }

        #region ISPRoleDefinition Members

        public string ID
        {
            get
            {
                return _ID;
            }
        }

        public string Name
        {
            get
            {
                return _name;
            }
        }

        public string Description
        {
            get
            {
                return _description;
            }
        }

        public SPRoleType RoleType
        {
            get
            {
                return _type;
            }
        }

        public SPWebCache ParentWeb
        {
            get
            {
                return _parentWeb;
            }
        }

        public string PermissionMaskId
        {
            get
            {
                return _basePermissionMaskId;
            }
        }

        public bool Hidden
        {
            get
            {
                return _hidden;
            }
        }

        #endregion ISPRoleDefinition Members
    }
}
