/*
 * Defines the parameter objects for the text and date functions, which are edited in a property
 * grid and serialized to XML under their own XmlType names. Each class only holds properties
 * backed by private fields. No function is evaluated here. The Description and DisplayName
 * attributes give the grid its help text and labels. Editor attributes attach myEditor as a
 * UITypeEditor to each input property. TypeConverter attributes attach the named converters to the
 * condition and format properties. The field initializers set the starting values a new setting
 * shows and that serialization writes if the user changes nothing: empty strings, Count of 1, the
 * EQUALS condition, and the MMMM and YYYY formats.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;

namespace Pelvera.DMS.Controls
{
    /// <summary>
    /// Summary description for PropertyGrid.
    /// </summary>
    [Serializable]
    [System.Xml.Serialization.XmlTypeAttribute("PropertyGrid")]
    public class PropertyGrid
    {
        /// <summary>
        /// The class has no members. Because it is declared in Pelvera.DMS.Controls, an unqualified
        /// PropertyGrid inside this namespace resolves to this type rather than to
        /// System.Windows.Forms.PropertyGrid.
        /// </summary>
        public PropertyGrid()
        {
        }
    }

    #region RegularExpressionFunction
    /// <summary>
    /// Holds the input text or field and a pattern. Both start as empty strings, so neither is null
    /// before the user edits it.
    /// </summary>
    [Serializable]
    [System.Xml.Serialization.XmlTypeAttribute("RegularExpressionFunctionSetting")]
    public class RegularExpressionFunctionSetting
    {
        [Description("Property is the free text or field name of which the right part is to be determined."),
        DisplayName("Property or Value"),
        Editor(typeof(myEditor), typeof(UITypeEditor))]
        public string Property
        {
            get { return _property; }
            set { _property = value; }
        }
        [Description("The pattern consists of various regular expression language elements that symbolically describe the string to match.")]
        public string Pattern
        {
            get { return _pattern; }
            set { _pattern = value; }
        }

        private string
                _property = string.Empty,
                _pattern = string.Empty;
    }
    #endregion

    #region SplitFunction

    /// <summary>
    /// Holds the input, the delimiter and the position of the piece to take.
    /// </summary>
    [Serializable]
    [System.Xml.Serialization.XmlTypeAttribute("SplitFunctionSetting")]
    public class SplitFunctionSettings
    {
        [Description("Property is the free text or field name of which the right part is to be determined."),
        DisplayName("Property or Value"),
        Editor(typeof(myEditor), typeof(UITypeEditor))]
        public string Property
        {
            get { return _property; }
            set { _property = value; }
        }

        [Description("The splitter delimits the substrings from parameter value.")]
        public string Splitter
        {
            get { return _splitter; }
            set { _splitter = value; }
        }

        [Description("The level of item to be extracted from parameter value.")]
        public int Level
        {
            get
            { return _level; }
            set
            { _level = value; }
        }

        /// <summary>
        /// _splitter has no initializer, so Splitter is null until it is set, and XmlSerializer
        /// then writes no element for it. Level starts at 0 because the int field has no
        /// initializer.
        /// </summary>
        private string
                _property = string.Empty,
                _splitter;
        private int _level;
    }
    #endregion

    #region RightFunction
    /// <summary>
    /// Holds the input and a character count for taking the right part of the text.
    /// </summary>
    [Serializable]
    [System.Xml.Serialization.XmlTypeAttribute("RightFunctionSettings")]
    public class RightFunctionSettings
    {
        [Description("Property is the free text or field name of which the right part is to be determined."),
        DisplayName("Property or Value"),
        Editor(typeof(myEditor), typeof(UITypeEditor))]
        public string Property
        {
            get { return _property; }
            set { _property = value; }
        }

        [Description("The count is the number of characters from the right part of the text. If it is not defined, one character is returned.")]
        public int Count
        {
            get { return _count; }
            set { _count = value; }
        }

        private string
                _property = string.Empty;
        /// <summary>
        /// The initializer supplies the default of one character named in the Count description.
        /// The setter stores any int as given, including zero or negative values.
        /// </summary>
        private int
                _count = 1;
    }
    #endregion

    #region LeftFunction
    /// <summary>
    /// Has the same shape and defaults as RightFunctionSettings (Property empty, Count 1), but
    /// serializes under the type name LeftFunctionSettings.
    /// </summary>
    [Serializable]
    [System.Xml.Serialization.XmlTypeAttribute("LeftFunctionSettings")]
    public class LeftFunctionSettings
    {
        [Description("Property is the free text or field name where the initial partial words are to be determined."),
        DisplayName("Property or Value"),
        Editor(typeof(myEditor), typeof(UITypeEditor))]
        public string Property
        {
            get { return _property; }
            set { _property = value; }
        }

        [Description("The count specifies the number of characters to be returned. If it is not defined, one character is returned.")]
        public int Count
        {
            get { return _count; }
            set { _count = value; }
        }

        private string
                _property = string.Empty;
        private int
                _count = 1;
    }
    #endregion

    #region LeftTrimFunction
    /// <summary>
    /// The XmlType name LtrimFunctionSettings differs in case from the class name, and the XML uses
    /// the XmlType name.
    /// </summary>
    [Serializable]
    [System.Xml.Serialization.XmlTypeAttribute("LtrimFunctionSettings")]
    public class LTrimFunctionSettings
    {
        [Description("Property is the free text or field name of which the left part is to be removed."),
        DisplayName("Property or Value"),
        Editor(typeof(myEditor), typeof(UITypeEditor))]
        public string Property
        {
            get { return _property; }
            set { _property = value; }
        }

        [Description("The count specifies the number of characters to be returned. If it is not defined, one character is returned.")]
        public int Count
        {
            get { return _count; }
            set { _count = value; }
        }

        private string
                _property = string.Empty;
        private int
                _count = 1;
    }
    #endregion

    #region RightTrimFunction
    /// <summary>
    /// Mirrors LTrimFunctionSettings with Count defaulting to 1, and serializes as
    /// RtrimFunctionSettings.
    /// </summary>
    [Serializable]
    [System.Xml.Serialization.XmlTypeAttribute("RtrimFunctionSettings")]
    public class RTrimFunctionSettings
    {
        [Description("Property is the free text or field name of which the right part is to be removed."),
        DisplayName("Property or Value"),
        Editor(typeof(myEditor), typeof(UITypeEditor))]
        public string Property
        {
            get { return _property; }
            set { _property = value; }
        }

        [Description("The count specifies the number of characters to be returned. If it is not defined, one character is returned.")]
        public int Count
        {
            get { return _count; }
            set { _count = value; }
        }

        private string
                _property = string.Empty;
        private int
                _count = 1;
    }
    #endregion

    #region CLEAR Requirements

    /// <summary>
    /// Has only an input property. With no DisplayName or Description, the grid labels it with the
    /// raw property name Property and shows no help text.
    /// </summary>
    [Serializable]
    [System.Xml.Serialization.XmlTypeAttribute("clearFunctionSettings")]
    public class ClearFunctionSettings
    {
        [Editor(typeof(myEditor), typeof(UITypeEditor))]
        public string Property
        {
            get
            {
                return _property;
            }
            set
            { _property = value; }
        }
        private string
                _property = String.Empty;
    }
    #endregion

    #region IfRequirements
    /// <summary>
    /// Holds the parts of a conditional: the input, a condition, a comparison value, and the
    /// results for the true and false cases.
    /// </summary>
    [Serializable]
    [System.Xml.Serialization.XmlTypeAttribute("IfFunctionSettings")]
    public class IFFunctionSettings
    {
        [Description("Property is a free text or field name that can be evaluated with Value."),
        DisplayName("Property or Value"),
        Editor(typeof(myEditor), typeof(UITypeEditor))]
        public string Property
        {
            get
            {
                return _property;
            }
            set { _property = value; }
        }
        /// <summary>
        /// The FilterConverter type converter is attached here, so the grid edits Condition through
        /// that converter and not as free text.
        /// </summary>
        [Description("Built-in condition to perform the logical_test."),
        TypeConverterAttribute(typeof(FilterConverter))]
        public string Condition
        {
            get { return _condition; }
            set { _condition = value; }
        }

        [Description("The value in text.")]
        public string Value
        {
            get { return _value; }
            set { _value = value; }
        }

        [Description("The value that you want to be returned if the logical_test argument evaluates to TRUE."),
        DisplayName("True Part")]
        public string TruePart
        {
            get { return _truePart; }
            set { _truePart = value; }
        }

        [Description("The value that you want to be returned if the logical_test argument evaluates to FALSE."),
        DisplayName("False Part")]
        public string FalsePart
        {
            get { return _falsePart; }
            set { _falsePart = value; }
        }
        /// <summary>
        /// Condition starts as StringResources.EQUALS, so a new setting always has a condition
        /// chosen. The other four strings start empty.
        /// </summary>
        private string
               _property = string.Empty,
               _condition = StringResources.EQUALS,
               _value = string.Empty,
               _truePart = string.Empty,
               _falsePart = string.Empty;
    }
    #endregion

    #region GETDay

    /// <summary>
    /// Has only one input, the date source.
    /// </summary>
    [Serializable]
    [System.Xml.Serialization.XmlTypeAttribute("getdayFunctionSettings")]
    public class GetDayFunctionSettings
    {
        /// <summary>
        /// XmlSerializer names the element after the public property DateProperty, not after the
        /// private field _fromdateproperty, so the field can be renamed without changing stored
        /// XML.
        /// </summary>
        [Description("The Property is the data value or field from which the day is extracted. Dockit uses the current date and time, if the date value is empty."),
        DisplayName("Date Property or Value"),
        Editor(typeof(myEditor), typeof(UITypeEditor))]
        public string DateProperty
        {
            get
            {
                return _fromdateproperty;
            }
            set
            {
                _fromdateproperty = value;
            }
        }
        private string
                _fromdateproperty = string.Empty;
    }
    #endregion

    #region GETMonth

    /// <summary>
    /// Holds the date source and the format in which the month is returned.
    /// </summary>
    [Serializable]
    [System.Xml.Serialization.XmlTypeAttribute("getMonthFunctionSettings")]
    public class GetMonthFunctionSettings
    {
        [Description("The DateProperty is the data value or field from which the month is extracted. Dockit uses the current date and time, if the date value is empty."),
        DisplayName("DateProperty or Value"),
        Editor(typeof(myEditor), typeof(UITypeEditor))]
        public string DateProperty
        {
            get
            {
                return _fromdateproperty;
            }
            set
            {
                _fromdateproperty = value;
            }
        }

        /// <summary>
        /// DateFormatConverter is attached here for editing the format. The initializer below sets
        /// the starting value to StringResources.MMMM.
        /// </summary>
        [TypeConverterAttribute(typeof(DateFormatConverter))]
        [Description("The MonthFormat is the format in which the month to get. E.g.. If 'MMM' is selected as a month format, then the function return the value in short format 'Dec'"),
        DisplayName("Month format")]
        public string MonthFormat
        {
            get
            {
                return _monthFormat;
            }
            set
            {
                _monthFormat = value;
            }
        }
        private string
                _fromdateproperty = string.Empty;

        private string
            _monthFormat = StringResources.MMMM;

    }
    #endregion

    #region GETYEAR

    /// <summary>
    /// Holds the date source and the format in which the year is returned.
    /// </summary>
    [Serializable]
    [System.Xml.Serialization.XmlTypeAttribute("getyearFunctionSettings")]
    public class GetYearFunctionSettings
    {
        [Description("The DateProperty is the data value or field from which the year is extracted. Dockit uses the current date and time, if the date value is empty."),
        DisplayName("Date Property or Value"),
        Editor(typeof(myEditor), typeof(UITypeEditor))]
        public string DateProperty
        {
            get
            {
                return _fromdateproperty;
            }
            set
            {
                _fromdateproperty = value;
            }
        }

        /// <summary>
        /// YearFormatConverter is attached here. The starting value is StringResources.YYYY, set in
        /// the initializer below.
        /// </summary>
        [TypeConverterAttribute(typeof(YearFormatConverter))]
        [Description("The YearFormat is the format in which the year to get. E.g.. If 'YY' is selected as a month format, then the function return the value in short format '98'"),
        DisplayName("Year format")]
        public string YearFormat
        {
            get
            {
                return _yearFormat;
            }
            set
            {
                _yearFormat = value;
            }
        }
        private string
                _fromdateproperty = string.Empty;

        private string
            _yearFormat = StringResources.YYYY;

    }
    #endregion

    #region Extract Requirements


    /// <summary>
    /// Holds the input, a condition and the value that condition uses.
    /// </summary>
    [Serializable]
    [System.Xml.Serialization.XmlTypeAttribute("ExtractFunctionSettings")]
    public class ExtractFunctionSettings
    {
        [Description("The Property is a free text or field name from which the value is extracted."),
        DisplayName("Property or Value"),
        Editor(typeof(myEditor), typeof(UITypeEditor))]
        public string Property
        {
            get
            {
                return _property;
            }
            set { _property = value; }
        }

        /// <summary>
        /// Uses ExtractFilterConverter rather than the FilterConverter used by IFFunctionSettings.
        /// Both conditions start at StringResources.EQUALS.
        /// </summary>
        [TypeConverterAttribute(typeof(ExtractFilterConverter))]
        [Description("The condition is the in-built operator.")]
        public string Condition
        {
            get { return _condition; }
            set { _condition = value; }
        }

        /// <summary>
        /// Stored in the field _value. XmlSerializer names the element ExtractValue after the
        /// property, not after the field.
        /// </summary>
        [Description("The Extracted value is the character."),
        DisplayName("Extract value")]
        public string ExtractValue
        {
            get { return _value; }
            set { _value = value; }
        }

        private string
               _property = string.Empty,
               _condition = StringResources.EQUALS,
               _value = string.Empty;
    }
    #endregion

    #region ExtractFolderName


    /// <summary>
    /// Holds the path input and the level of the folder to take from it.
    /// </summary>
    [Serializable]
    [System.Xml.Serialization.XmlTypeAttribute("ExtFolderFunctionSettings")]
    public class ExtractFolderNameFunctionSettings
    {
        [Description("The Property is a free text or field name of the path from which the folder is extracted."),
        DisplayName("Property or Value"),
        Editor(typeof(myEditor), typeof(UITypeEditor))]
        public string Property
        {
            get
            {
                return _property;
            }
            set { _property = value; }
        }
        /// <summary>
        /// Backed by _position, which has no initializer, so Level is 0 until it is set.
        /// </summary>
        [Description("The Level of the folder to be extracted.")]
        public int Level
        {
            get
            { return _position; }
            set
            { _position = value; }
        }
        private string
                _property = string.Empty;
        private int
            _position;
    }
    #endregion
}
