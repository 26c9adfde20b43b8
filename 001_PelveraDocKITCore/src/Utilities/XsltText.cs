/*
 * Defines case-insensitive XPath functions named "equals" and "starts-with" through a base class
 * that holds the name, argument count, argument types and result type that IXsltContextFunction
 * exposes. The constructor must call New before Invoke runs, because Invoke chooses its behaviour
 * from the stored name. Each argument is reduced to a string first. A node-set gives the value of
 * its first node, and any other value is formatted with the invariant culture.
 */
using System;
using System.Xml.Xsl;
using System.Xml.XPath;
using System.Globalization;

namespace Pelvera.DocKIT.Core.Utilities
{
    public class XsltText : XsltContextFunctionBase
    {

        public XsltText(string name)
        {
            // Both functions take exactly two string arguments; Invoke returns a bool, matching the
            // declared Boolean.
            this.New(name, 2, 2, new XPathResultType[] { XPathResultType.String, XPathResultType.String }, XPathResultType.Boolean);
        }
        /// <summary>
        /// The name set at construction selects the behaviour, and any other name returns null
        /// instead of a Boolean.
        /// </summary>
        public override object Invoke(XsltContext xsltContext, object[] args, XPathNavigator docContext)
        {
            switch (this._name)
            {
                case "equals":
                    {
                        String strValue1 = XsltContextFunctionBase.GetArg(args[0]);
                        String strValue2 = XsltContextFunctionBase.GetArg(args[1]);

                        // InvariantCultureIgnoreCase makes "ABC" and "abc" equal.
                        return String.Equals(strValue1, strValue2, StringComparison.InvariantCultureIgnoreCase);
                    }
                case "starts-with":
                    {
                        String strValue1 = XsltContextFunctionBase.GetArg(args[0]);
                        String strValue2 = XsltContextFunctionBase.GetArg(args[1]);

                        // If the second argument is empty, this returns true for any first
                        // argument.
                        return strValue1.StartsWith(strValue2, StringComparison.InvariantCultureIgnoreCase);
                    }
                default:
                    break;
            }
            return null;
        }
    }

    public class XsltContextFunctionBase : IXsltContextFunction
    {

        #region Protected - Data Members

        protected XPathResultType[] _argTypes;
        protected XPathResultType _returnType;
        protected String _name;
        protected int _minArgs;
        protected int _maxArgs;
        #endregion

        #region Public - Properties

        public int Minargs
        {
            get { return this._minArgs; }
        }

        public int Maxargs
        {
            get { return this._maxArgs; }
        }

        public XPathResultType[] ArgTypes
        {
            get { return this._argTypes; }
        }
        public XPathResultType ReturnType
        {
            get { return this._returnType; }
        }

        #endregion

        /// <summary>
        /// Until this is called, Minargs and Maxargs are zero and ArgTypes and the name are null.
        /// </summary>
        public void New(String name, Int32 minArgs, Int32 maxArgs, XPathResultType[] argTypes, XPathResultType returnType)
        {
            this._name = name;
            this._minArgs = minArgs;
            this._maxArgs = maxArgs;
            this._argTypes = argTypes;
            this._returnType = returnType;
        }


        public virtual object Invoke(XsltContext xsltContext, object[] args, XPathNavigator docContext)
        {
            return null;
        }

        #region Protected/Internal - Methods 

        /// <summary>
        /// Node-set arguments arrive as XPathNodeIterator and are handled separately, while
        /// strings, numbers and Booleans go to GetRegularArg.
        /// </summary>
        protected internal static String GetArg(object arg)
        {
            XPathNodeIterator itr = arg as XPathNodeIterator;

            if (itr != null)
            {
                return XsltContextFunctionBase.GetPathArg(itr);
            }
            return XsltContextFunctionBase.GetRegularArg(arg);
        }

        protected internal static string GetPathArg(XPathNodeIterator iterator)
        {
            // MoveNext must succeed before Current can be read, and it advances the iterator, so
            // only the first node's value is used. An empty node-set gives an empty string.
            if (iterator.MoveNext())
            {
                return iterator.Current.Value;
            }
            return string.Empty;
        }

        protected internal static string GetRegularArg(object arg)
        {
            string argString = arg as string;
            if (argString != null)
            {
                return argString;
            }
            if (arg.GetType().Equals(typeof(double)))
            {
                // G15 with the invariant culture gives 1.5 as "1.5" and 1e20 as "1E+20", whatever
                // the current culture.
                return Convert.ToDouble(arg).ToString("G15", (IFormatProvider)NumberFormatInfo.InvariantInfo);
            }
            if (arg.GetType().Equals(typeof(bool)))
            {
                // Boolean.ToString gives "True" or "False", which "equals" still matches against
                // "true" because it ignores case.
                return Convert.ToBoolean(arg).ToString();
            }
            return Convert.ToString(arg, (IFormatProvider)NumberFormatInfo.InvariantInfo);
        }
        #endregion
    }
}
