/*
 * Supplies a custom XPath context in which every function call, whatever its prefix or name,
 * resolves to a new XsltText built from the name, variables resolve to null, any two documents
 * compare as equal, and whitespace is always preserved.
 */
using System.Xml.Xsl;
using System.Xml.XPath;

namespace Pelvera.Dockit.Planner.Core.Utilities
{
    internal class XPathXsltContext : XsltContext
    {
        public override IXsltContextFunction ResolveFunction(string prefix, string name, XPathResultType[] ArgTypes)
        {
            string ns = LookupNamespace(prefix);
            return new XsltText(name);
        }
        public override IXsltContextVariable ResolveVariable(string prefix, string name)
        {
            return null;
        }

        public override int CompareDocument(string baseUri, string nextbaseUri)
        {
            return 0;
        }

        public override bool PreserveWhitespace(XPathNavigator node)
        {
            return true;
        }
        public override bool Whitespace
        {
            get
            {
                return true;
            }
        }

    }
}
