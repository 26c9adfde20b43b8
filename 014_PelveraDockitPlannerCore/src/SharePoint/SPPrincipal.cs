/*
 * Wraps one user or group element from a SharePoint SOAP response as a read-only ISPPrincipal. The
 * constructor copies the id, title, login name, email and description attributes once, and uses an
 * empty string for any attribute that is missing. It derives the principal type from the
 * domain-group attribute. The context is only stored and handed back through Context.
 */
using System;
using System.Xml;
using Pelvera.Dockit.Planner.Core.Utilities;
using Microsoft.SharePoint.Client.Utilities;
using PrincipalType = Pelvera.DocKIT.Utilities.PrincipalType;
using ISPPrincipal = Pelvera.DocKIT.Utilities.ISPPrincipal;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public sealed class SPPrincipal : ISPPrincipal
    {
        private readonly string _id;
        private readonly string _name;
        private readonly string _loginName;
        private readonly string _email;
        private readonly string _description;
        private readonly PrincipalType _principalType;
        private readonly Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext _context;

        internal SPPrincipal(Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext context, XmlElement userNode)
        {
            _context = context;

            _id =               GetAttributes(Constants.ATTRIBUTE_ID, userNode);
            _name =             GetAttributes(Constants.ATTRIBUTE_TITLE, userNode);
            _loginName =        GetAttributes(Constants.ATTRIBUTE_LOGIN_NAME, userNode);
            _email =            GetAttributes(Constants.ATTRIBUTE_EMAIL, userNode);
            _description =      GetAttributes(Constants.ATTRIBUTE_DESCRIPTION, userNode);


            // An element without the domain-group attribute is treated as a SharePoint group. When
            // the attribute is present, its text decides between security group and user.
            if(userNode.HasAttribute(Constants.ATTRIBUTE_IS_DOMAIN_GROUP))
            {
                _principalType = GetPrincipalType(userNode.Attributes[Constants.ATTRIBUTE_IS_DOMAIN_GROUP].Value);
            }
            else
            {
                _principalType = PrincipalType.SharePointGroup;
            }
        }

        public string ID { get { return this._id; } }

        /// <summary>
        /// Exposes ID through the interface's differently cased Id member, so both return the same
        /// attribute value.
        /// </summary>
        string ISPPrincipal.Id { get { return this.ID; } }

        public string Name { get { return this._name; } }

        public string LoginName { get { return this._loginName; } }

        public string Email { get { return this._email; } }

        public string Description { get { return this._description; } }

        public PrincipalType PrincipalType { get { return this._principalType; } }

        public Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext Context
        {
            get { return this._context; }
        }

        /// <summary>
        /// Convert.ToBoolean ignores case and surrounding spaces, so "true" gives SecurityGroup and
        /// "False" gives User. Any other text throws FormatException out of the constructor.
        /// </summary>
        private PrincipalType GetPrincipalType(string IsDomainGroup)
        {
            if (Convert.ToBoolean(IsDomainGroup))
            {
                return PrincipalType.SecurityGroup;
            }
            return PrincipalType.User;
        }

        /// <summary>
        /// Returns an empty string rather than null for an absent attribute, so these string fields
        /// are never null.
        /// </summary>
        private string GetAttributes(string attribute, XmlElement userNode)
        {
            if (userNode.HasAttribute(attribute))
            {
                return userNode.Attributes[attribute].Value;
            }
            return string.Empty;
        }
    }
}
