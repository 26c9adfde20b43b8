/*
 * Holds one SharePoint principal's identity values (ID, Name, Title, LoginName, Email,
 * TrimmedLoginName, Type), filled from one of four sources: attributes of an XmlElement, child
 * nodes under one XPath navigator, every node of an XPath iterator, or a client-object-model User.
 * Each constructor fills a different subset of the fields, so which fields can be null depends on
 * how the object was built. The two Compare overloads then test the principal against a plain
 * string or against a RoleAssignment member, without case sensitivity. SPUserQueryResult is a
 * separate settable holder for the outcome of a user lookup.
 */
using System;
using System.Linq;
using System.Xml.XPath;
using Core.SharePoint;
using Pelvera.Dockit.Planner.Core.Utilities;
using SPClaimsContext = Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext;
using SPPrincipalType = Pelvera.DocKIT.Core.SharePoint.SPPrincipalType;
using SPUserQueryResultStatus = Pelvera.DocKIT.Core.SharePoint.SPUserQueryResultStatus;
using PrincipalType = Pelvera.DocKIT.Utilities.PrincipalType;
namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    #region SPPrincipalCache

    public class SPPrincipalCache
    {
        /// <summary>
        /// Only the XmlElement constructor assigns this; the other three constructors leave it
        /// null.
        /// </summary>
        internal Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext _context;

        internal Int32 ID
        {
            get;
            private set;
        }
        
        internal String Name
        {
            get;
            private set;
        }

        internal String Title
        {
            get;
            private set;
        }

        internal String LoginName
        {
            get;
            private set;
        }

        internal String Email
        {
            get;
            private set;
        }

        /// <summary>
        /// Set by the navigator, iterator and User constructors; the XmlElement constructor never
        /// assigns it, so it stays null there.
        /// </summary>
        internal String TrimmedLoginName
        {
            get;
            private set;
        }

        /// <summary>
        /// Only the XmlElement constructor fills this (empty when the attribute is absent); every
        /// other constructor leaves it null.
        /// </summary>
        private readonly String _description;
        public String Description
        {
            get
            {
                return this._description;
            }
        }

        internal SPPrincipalType Type
        {
            get;
            private set;
        }

        /// <summary>
        /// Each value comes from GetAttributes, so a missing attribute becomes an empty string
        /// rather than null. For ID that empty string makes Convert.ToInt32 throw FormatException,
        /// so the ID attribute must be present and numeric.
        /// </summary>
        internal SPPrincipalCache(Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext context, System.Xml.XmlElement userNode)
        {
            this._context = context;
            this.ID = Convert.ToInt32(this.GetAttributes(global::Core.SharePoint.ku.bju(), userNode));
            this.Name = this.GetAttributes(global::Core.SharePoint.ku.Ϊ(), userNode);
            this.LoginName = this.GetAttributes(global::Core.SharePoint.ku.dup(), userNode);
            this.Email = this.GetAttributes(global::Core.SharePoint.ku.ªΘ(), userNode);
            this._description = this.GetAttributes(global::Core.SharePoint.ku.Ϋ(), userNode);
            // With the attribute present, its text must parse as a boolean ("True" gives
            // SecurityGroup, "False" gives User, case-insensitive) or Convert.ToBoolean throws
            // FormatException. Without the attribute the principal is taken to be a
            // SharePointGroup.
            if (userNode.HasAttribute(global::Core.SharePoint.ku.ªΙ()))
            {
                this.Type = this.GetPrincipalType(userNode.Attributes[global::Core.SharePoint.ku.ªΙ()].Value, true);
            }
            else
            {
                this.Type = SPPrincipalType.SharePointGroup;
            }
        }

        /// <summary>
        /// Each value is read from a child node found by XPath in the context's DefaultNamespaces.
        /// A missing ID node makes SelectSingleNode return null, so reading ValueAsInt throws.
        /// </summary>
        internal SPPrincipalCache(System.Xml.XPath.XPathNavigator navigator)
        {
            this.ID = navigator.SelectSingleNode(global::Core.SharePoint.ku.ª(), Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.DefaultNamespaces).ValueAsInt;
            this.Name = navigator.SelectSingleNode(global::Core.SharePoint.ku.coj(), Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
            this.Title = navigator.SelectSingleNode(global::Core.SharePoint.ku.Ε(), Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
            this.LoginName = navigator.SelectSingleNode(global::Core.SharePoint.ku.ªΕ(), Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
            this.Email = navigator.SelectSingleNode(global::Core.SharePoint.ku.ªΖ(), Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
            // This calls the one-argument static overload, which classifies by string prefix, not
            // the boolean overload used by the XmlElement constructor.
            this.Type = GetPrincipalType(navigator.SelectSingleNode(global::Core.SharePoint.ku.ªΗ(), Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty());
            // TrimmedLoginName is the second '|'-separated segment, not the last. For example,
            // "x|y|z" gives "y", "plain" keeps "plain", and an empty login gives an empty string.
            if (!string.IsNullOrEmpty(this.LoginName))
            {
                string[] strArray = this.LoginName.Split(new char[] { '|' });
                if (strArray.Count<string>() > 1)
                {
                    this.TrimmedLoginName = strArray[1];
                }
                else
                {
                    this.TrimmedLoginName = this.LoginName;
                }
            }
            else
            {
                this.TrimmedLoginName = String.Empty;
            }
        }

        /// <summary>
        /// Never returns null: either the attribute's value or String.Empty.
        /// </summary>
        private string GetAttributes(string attribute, System.Xml.XmlElement userNode)
        {
            if (userNode.HasAttribute(attribute))
            {
                return userNode.Attributes[attribute].Value;
            }
            return String.Empty;
        }

        /// <summary>
        /// Convert.ToBoolean accepts only "True" or "False" in any case and throws FormatException
        /// on other text. The isRestApi argument does not affect the result.
        /// </summary>
        private SPPrincipalType GetPrincipalType(string IsDomainGroup, bool isRestApi)
        {
            if (Convert.ToBoolean(IsDomainGroup))
            {
                return SPPrincipalType.SecurityGroup;
            }
            return SPPrincipalType.User;
        }

        /// <summary>
        /// Every pass of the loop overwrites all fields, so with several nodes the object ends up
        /// holding the last node's values. With an empty iterator, ID stays 0 and every string
        /// stays null, and Compare then throws on LoginName. Type is cast straight from the node's
        /// integer value.
        /// </summary>
        internal SPPrincipalCache(System.Xml.XPath.XPathNodeIterator iterator)
        {
            while (iterator.MoveNext())
            {
                ID = iterator.Current.SelectSingleNode(ku.ª(), SPClaimsContext.DefaultNamespaces).ValueAsInt;
                Title = iterator.Current.SelectSingleNode(ku.Ε(), SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                LoginName = iterator.Current.SelectSingleNode(ku.duo(), SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                Name = LoginName;
                Email = iterator.Current.SelectSingleNode(ku.duv(), SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                Type = (SPPrincipalType)iterator.Current.SelectSingleNode(ku.ªΔ(), SPClaimsContext.DefaultNamespaces).ValueAsInt;
                if (!String.IsNullOrEmpty(LoginName))
                {
                    String[] split = LoginName.Split('|');
                    if (split.Count() > 1)
                        TrimmedLoginName = split[1];
                    else
                        TrimmedLoginName = LoginName;
                }
                else
                {
                    TrimmedLoginName = String.Empty;
                }
            }
        }

        internal SPPrincipalCache(Microsoft.SharePoint.Client.User user)
        {
            ID = user.Id;
            Name = user.LoginName;
            Title = user.Title;
            LoginName = user.Email;
            Email = user.Email;
            // The conversion is a cast by underlying number, so it relies on both enums using the
            // same numeric values.
            Type = (SPPrincipalType)user.PrincipalType;
            if (!String.IsNullOrEmpty(Name))
            {
                String[] split = Name.Split('|');
                if (split.Count() > 1)
                    TrimmedLoginName = split[1];
                else
                    TrimmedLoginName = LoginName;
            }
            else
            {
                TrimmedLoginName = String.Empty;
            }
        }

        /// <summary>
        /// The prefixes are tested in order, ignoring case, and the first match wins. Null,
        /// whitespace or a value matching none of the prefixes gives None.
        /// </summary>
        internal static SPPrincipalType GetPrincipalType(string contentTypeId)
        {
            if (string.IsNullOrWhiteSpace(contentTypeId))
            {
                return SPPrincipalType.None;
            }
            else if (contentTypeId.StartsWith(ku.ªΑ(), StringComparison.InvariantCultureIgnoreCase))
            {
                return SPPrincipalType.User;
            }
            else if (contentTypeId.StartsWith(ku.ªΒ(), StringComparison.InvariantCultureIgnoreCase))
            {
                return SPPrincipalType.SharePointGroup;
            }
            else if (contentTypeId.StartsWith(ku.ªΓ(), StringComparison.InvariantCultureIgnoreCase))
            {
                return SPPrincipalType.SecurityGroup;
            }
            else
            {
                return SPPrincipalType.None;
            }
        }

        /// <summary>
        /// The target matches when it equals, ignoring case, any of LoginName, Name, Email or
        /// Title. Any of LoginName, Name or Email left null throws when it is reached and no earlier
        /// field has matched; a null Title, as from the XmlElement constructor, does not match.
        /// </summary>
        internal bool Compare(String targetUser)
        {
            if (LoginName.Equals(targetUser, StringComparison.InvariantCultureIgnoreCase) ||
                Name.Equals(targetUser, StringComparison.InvariantCultureIgnoreCase))
            {
                return true;
            }
            if (Email.Equals(targetUser, StringComparison.InvariantCultureIgnoreCase))
            {
                return true;
            }
            if (String.Equals(Title, targetUser, StringComparison.InvariantCultureIgnoreCase))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// The login comparison runs first. The title is consulted only when the member's Title is
        /// non-empty, so two principals with empty titles never match on title. CSOM throws if
        /// Member.LoginName or Member.Title was not loaded before this is called. A null LoginName
        /// on this object throws.
        /// </summary>
        internal bool Compare(Microsoft.SharePoint.Client.RoleAssignment roleAssignment)
        {
            if (LoginName.Equals(roleAssignment.Member.LoginName, StringComparison.InvariantCultureIgnoreCase))
            {
                return true;
            }
            else if (!String.IsNullOrEmpty(roleAssignment.Member.Title) && String.Equals(Title, roleAssignment.Member.Title, StringComparison.InvariantCultureIgnoreCase))
            {
                return true;
            }
            return false;
        }       
    }

    /// <summary>
    /// A mutable record with public setters; nothing shown here creates or fills it.
    /// </summary>
    internal class SPUserQueryResult
    {
        internal SPUserQueryResultStatus Status
        {
            get;
            set;
        }

        internal int UserId
        {
            get;
            set;
        }
       
        internal String UserName
        {
            get;
            set;
        }
        internal String Name
        {
            get;
            set;
        }
        internal String Email
        {
            get;
            set;
        }
        internal SPPrincipalType PrincipalType
        {
            get;
            set;
        }
        
    }

    #endregion

}
