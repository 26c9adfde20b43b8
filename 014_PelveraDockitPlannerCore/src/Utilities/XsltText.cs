/*
 * Implements the function that XPathXsltContext resolves every XPath call to. It declares two
 * string arguments and a boolean result, then tests invariant-culture case-insensitive equality
 * for the compare name, or a prefix match for the starts-with name, and returns null for any other
 * name.
 */
using System;
using System.Xml.Xsl;
using System.Xml.XPath;

namespace Pelvera.Dockit.Planner.Core.Utilities
{
    internal class XsltText : XsltContextFunctionBase
    {
        public XsltText(string name)
        {
            New(name, 2, 2, new XPathResultType[] { XPathResultType.String, XPathResultType.String }, XPathResultType.Boolean);
        }

        public override object Invoke(XsltContext xsltContext, object[] args, XPathNavigator docContext)
        {
            if (name == Constants.CompareFunctionName)
            {
                string firstValue = ConvertToString(args[0]);
                string secondValue = ConvertToString(args[1]);
                // Example: "Plan" and "PLAN" compare equal.
                return string.Equals(firstValue, secondValue, StringComparison.InvariantCultureIgnoreCase);
            }

            if (name == Constants.StartsWithFunctionName)
            {
                string value = ConvertToString(args[0]);
                string prefix = ConvertToString(args[1]);
                return value.StartsWith(prefix, StringComparison.InvariantCultureIgnoreCase);
            }

            return null;
        }
    }
}
