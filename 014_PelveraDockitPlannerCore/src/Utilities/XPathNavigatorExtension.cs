using System;
using System.Xml.XPath;

namespace Pelvera.Dockit.Planner.Core.Utilities
{
    internal static class XPathNavigatorExtension
    {
        #region Public Methods

        /// <summary>
        /// Get the value if not null else returns empty
        /// </summary>
        /// <param name="navigator">XPathNavigator object</param>
        /// <returns>Empty if navigator is null or its value</returns>
        internal static string GetNodeValueOrEmpty(this XPathNavigator navigator)
        {
            if (navigator != null)
            {
                return navigator.Value;
            }

            return string.Empty;
        }

        /// <summary>
        /// Ensure that the XPathNavigator object is available
        /// </summary>
        /// <param name="navigator">XPathNavigator object</param>
        /// <param name="name">Name of the object for which the navigator object is got</param>
        /// <returns>XPathNavigator object</returns>
        /// <exception cref="ArgumentNullException">If navigator is null</exception>
        internal static XPathNavigator EnsureAvailability(this XPathNavigator navigator, string name)
        {
            if (navigator == null)
            {
                throw new ArgumentNullException(name, Constants.XPathNavigatorCannotBeNullMessage);
            }

            return navigator;
        }

        #endregion Public Methods
    }
}
