/*
 * Extension methods for an XPathNavigator that may be null: one reads its string value and falls
 * back to an empty string, the other throws when it is absent.
 */
using System;
using System.Xml.XPath;

namespace Pelvera.DocKIT.Core.Utilities
{
    public static class XPathNavigatorExtension
    {
        public static String GetNodeValueOrEmpty(this XPathNavigator navigator)
        {
            if (navigator != null)
            {
                return navigator.Value;
            }
            else
            {
                return String.Empty;
            }
        }

        /// <summary>
        /// A null navigator raises ArgumentNullException with name as the parameter name; otherwise
        /// the same navigator is returned so the call can be chained.
        /// </summary>
        public static XPathNavigator EnsureAvailability(this XPathNavigator navigator, String name = null)
        {
            if (navigator == null)
            {
                throw new ArgumentNullException(name, "Navigator is missing.");
            }
            else
            {
                return navigator;
            }
        }
    }
}
