using System.Xml.XPath;
using System.Xml.Xsl;

namespace Pelvera.DocKIT.Core.Utilities
{
    /// <summary>
    /// The namespaces and functions of the XPath queries over term store answers: every function
    /// a query names is an XsltText.
    /// </summary>
    public class XPathXsltContext : XsltContext
    {
        public override IXsltContextFunction ResolveFunction(string prefix, string name, XPathResultType[] argTypes)
        {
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
            get { return true; }
        }
    }
}
