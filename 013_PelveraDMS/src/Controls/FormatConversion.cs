using System;
using System.ComponentModel;
using System.Globalization;
using System.Xml.Serialization;

namespace Pelvera.DMS.Controls
{
    /// <summary>
    /// The GetTimeFunctionSettings class provides the settings for the getTime() function.
    /// It holds the date value or field from which the time is extracted.
    /// </summary>
    [Serializable, XmlType("gettimeFunctionSettings")]
    public class GetTimeFunctionSettings
    {
        #region properties
        /// <summary>
        /// Starting with an empty string means a fresh settings object serializes and displays an
        /// empty value rather than null.
        /// </summary>
        string _fromdateproperty = string.Empty;

        /// <summary>
        ///  The DateProperty property can be a constant value or property name.
        /// </summary>
        [Editor(typeof(Controls.myEditor), typeof(System.Drawing.Design.UITypeEditor)), DisplayName("Date Property or Value"), Description("The DateProperty is the data value or field from which the time is extracted.")]
        public string DateProperty
        {
            get
            {
                return _fromdateproperty;
            }
            set
            {
                // The setter accepts any value, including null or empty. The empty-name check
                // applies only to values that pass through myPropertyConverter.
                _fromdateproperty = value;
            }
        }
        #endregion
    }

    /// <summary>
    /// The GetDifferenceFunctionSettings class provides the settings for the getDifference() function.
    /// It holds the date value or field from which a second date value or field is subtracted.
    /// </summary>
    [Serializable, XmlType("getdiffFunctionSettings")]
    public class GetDifferenceFunctionSettings
    {
        #region StringProperties
        /// <summary>
        /// Both fields start empty, so an unset date serializes as an empty value rather than being
        /// left out or null.
        /// </summary>
        string _fromdateproperty = string.Empty;
        string _todateProperty = string.Empty;
        #endregion

        #region public string Property

        /// <summary>
        /// The DateProperty property can be a constant value or property name.
        /// </summary>
        [Editor(typeof(Controls.myEditor), typeof(System.Drawing.Design.UITypeEditor)), DisplayName("Date Property or Value"), Description("The DateProperty is the data value or field from which the date is subtracted.")]
        public string DateProperty
        {
            get
            {
                return _fromdateproperty;
            }
            set
            {
                // No check is made here that this date is later than ToDateProperty. Whatever
                // value is set is stored as is.
                _fromdateproperty = value;
            }
        }

        /// <summary>
        /// The ToDateProperty property can be a constant value or property name.
        /// </summary>
        [Editor(typeof(Controls.myEditor), typeof(System.Drawing.Design.UITypeEditor)), DisplayName("Date Property or Value"), Description("The ToDateProperty is the data value or field subtracted.")]
        public string ToDateProperty
        {
            get
            {
                return _todateProperty;
            }
            set
            {
                // Any value is stored as is, and this value is subtracted from DateProperty.
                _todateProperty = value;
            }
        }
        #endregion
    }

    /// <summary>
    /// UI converter for time format function
    /// </summary>
    [Serializable, XmlType("timeconv")]
    public class TimeFormatConverter : StringConverter
    {
        #region public override methods
        /// <summary>
        /// The GetStandardValuesSupported method, in general checks whether the given UI property uses any converter that supports Standard Values.
        /// The GetStandardValues would be used in conjuction with the TypeConverter.StandardValuesCollection that has some built-in list of entities to be displayed to the user.
        /// </summary>
        /// <param name="context">The ITypeDescriptorContext enables to get additional informations about the execution context
        /// and provide controls with which the user interface can be represented.</param>
        /// <returns></returns>
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            // Without true here, the grid never asks for the standard values and shows a plain
            // text box instead of the list.
            return true;
        }

        /// <summary>
        /// The GetStandardValues returns a collection of standard values.
        /// </summary>
        /// <param name="context">The ITypeDescriptorContext enables to get additional informations about the execution context
        /// and provide controls with which the user interface can be represented.</param>
        /// <returns></returns>
        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // The drop-down shows these fifteen entries in exactly this order. Because the list is
            // exclusive, adding, removing or reordering an entry changes which formats a user can
            // pick at all.
            return new TypeConverter.StandardValuesCollection(new string[] { u.о(), u.п(), u.р(), u.с(), u.т(), u.у(), u.ф(), u.ч(), u.ц(), u.qv(), u.ш(), u.щ(), u.ъ(), u.ы(), u.ь()});
        }

        /// <summary>
        /// The GetStandardValuesExclusive method indicates whether the collection of standard values returned from
        /// the GetStandardValues call is an exclusive list.
        /// If you return an exclusive list from GetStandardValues, and GetStandardValuesExclusive returns true, then the user will
        /// be allowed to pick a value from the list only.
        /// If, however, GetStandardValuesExclusive is returns false, the user will be allowed to type a new value into the field.
        /// </summary>
        /// <param name="context">The ITypeDescriptorContext enables to get additional informations about the execution context
        /// and provide controls with which the user interface can be represented.</param>
        /// <returns></returns>
        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
        {
            // Returning true makes the grid offer a drop-down only, so a format typed by hand is
            // refused. Any format outside the list above can never be chosen through the grid.
            return true;
        }
        #endregion
    }

    /// <summary>
    /// Converter for property names; an empty property name is rejected.
    /// </summary>
    [Serializable, XmlType("mypropconv")]
    public class myPropertyConverter : StringConverter
    {
        #region public overridden methods
        /// <summary>
        /// The CanConvertFrom method returns true when the source type is string or the base converter supports it.
        /// </summary>
        /// <param name="context">The type descriptor context; may be null.</param>
        /// <param name="sourceType">The type to convert from.</param>
        /// <returns></returns>
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            // Check whether the value passed is string
            if (sourceType == typeof(string))
            {
                // Accepting string means text typed into the grid is routed through ConvertFrom
                // and its empty-name check.
                return true;
            }
            // Otherwise, defer to the base class.
            return base.CanConvertFrom(context, sourceType);
        }

        /// <summary>
        /// The ConvertFrom method converts the value to a string and rejects empty values.
        /// </summary>
        /// <param name="context">The type descriptor context; may be null.</param>
        /// <param name="culture">UI info.</param>
        /// <param name="value">The value to convert.</param>
        /// <returns></returns>
        public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            // Convert.ToString returns an empty string for null, so a null value is rejected by
            // the same check as an empty one.
            string str = System.Convert.ToString(value);

            // Check for empty values
            if (!this.validate(str))
            {
                // The exception stops the conversion, so no value is returned and the property
                // keeps its previous content.
                throw (new Exception(u.н()));
            }
            return str;
        }
        #endregion

        #region private methods
        /// <summary>
	    /// Validates the property name, whether it is empty.
	    /// </summary>
	    /// <param name="value"></param>
	    /// <returns></returns>
        private bool validate(string value)
        {
            // Only a string that compares equal to empty fails. A name made only of spaces passes
            // and is returned unchanged.
            if (string.Compare(value, string.Empty, false) == 0)
                return false;
            return true;
        }
        #endregion
    }
}
