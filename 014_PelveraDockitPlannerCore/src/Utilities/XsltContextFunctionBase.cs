/*
 * Provides the metadata the XPath engine reads from a custom function, namely its argument count
 * range, argument types and return type, plus helpers that turn XPath argument values into
 * strings. A subclass fills the metadata by calling New and overrides Invoke, which returns null
 * here.
 */
using System;
using System.Globalization;
using System.Xml.Xsl;
using System.Xml.XPath;

namespace Pelvera.Dockit.Planner.Core.Utilities
{

    internal class XsltContextFunctionBase : IXsltContextFunction
    {
        protected XPathResultType[] m_argTypes;
        protected XPathResultType m_returnType;

        protected string name;

        protected int m_minArgs;
        protected int m_maxArgs;


        public int Minargs
        {
            get { return m_minArgs; }
        }

        public int Maxargs
        {
            get { return m_maxArgs; }
        }

        public XPathResultType[] ArgTypes
        {
            get { return m_argTypes; }
        }

        public XPathResultType ReturnType
        {
            get { return m_returnType; }
        }

        /// <summary>
        /// New is an ordinary method, not a constructor: a subclass must call it from its own
        /// constructor, or all fields keep their defaults.
        /// </summary>
        public void New(string name, int minArgs, int maxArgs, XPathResultType[] argTypes, XPathResultType returnType)
        {
            this.name = name;
            this.m_minArgs = minArgs;
            this.m_maxArgs = maxArgs;
            this.m_argTypes = argTypes;
            this.m_returnType = returnType;
        }

        public virtual object Invoke(XsltContext xsltContext, object[] args, XPathNavigator docContext)
        {
            return null;
        }

        protected internal static string ConvertToString(object argument)
        {
            XPathNodeIterator iterator = argument as XPathNodeIterator;
            if (iterator != null)
                return IteratorToString(iterator);

            return ToXPathString(argument);
        }

        /// <summary>
        /// Only the first node of a node-set counts: its string value is returned, or an empty
        /// string if the set is empty.
        /// </summary>
        protected internal static string IteratorToString(XPathNodeIterator iterator)
        {
            if (iterator.MoveNext())
                return iterator.Current.Value;

            return String.Empty;
        }

        protected internal static string ToXPathString(object value)
        {
            string stringValue = value as string;

            if (stringValue != null)
                return stringValue;

            // XPath numbers arrive as double; the "R" round-trip format with invariant culture
            // turns 3.0 into "3" and 0.1 into "0.1".
            if (value.GetType().Equals(typeof(double)))
                return Convert.ToDouble(value).ToString("R", NumberFormatInfo.InvariantInfo);

            // bool.ToString yields the capitalised "True" or "False".
            if (value.GetType().Equals(typeof(bool)))
                return Convert.ToBoolean(value).ToString();

            return Convert.ToString(value, NumberFormatInfo.InvariantInfo);
        }
    }
}
