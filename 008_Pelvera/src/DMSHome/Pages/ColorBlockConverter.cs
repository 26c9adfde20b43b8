/*
 * Turns a WPF group header into a brush for its category colour. Convert reads the grouping's
 * property name through non-public reflection, and only groups built on a property called Category
 * (any case) get a colour. The group's name is then looked up in the map from
 * CategoryManager.DeserializeGroups, and the matched string is parsed by BrushConverter. A failed
 * check yields a transparent brush, except a non-group input, which yields null.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Windows.Data;
using Pelvera.Dockit.AllList;

namespace DMSHome.Pages
{
    public class ColorBlockConverter : IValueConverter
    {
        public object Convert(object element, Type targetType, object parameter, CultureInfo culture)
        {
            System.Windows.Media.Brush result = System.Windows.Media.Brushes.Transparent;
            if (!(element is System.Windows.Data.CollectionViewGroup))
                return null;
            System.Windows.Data.CollectionViewGroup collectionViewGroup = (CollectionViewGroup)element;
            if (collectionViewGroup == null)
                return result;
            // GroupConfig and GroupDescription are non-public members of the framework group
            // class, read by reflection; if either lookup finds no property the brush stays
            // transparent.
            System.Reflection.PropertyInfo property = collectionViewGroup.GetType().GetProperty("GroupConfig", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
            if (property == null)
                return result;
            var coll = (CollectionViewGroup)property.GetValue(collectionViewGroup, null);
            property = coll.GetType().GetProperty("GroupDescription", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
            if (property == null)
                return result;
            var groupdesc = property.GetValue(coll, null);
            // The description is cast to PropertyGroupDescription, so grouping by another
            // description type throws here instead of returning transparent.
            if (!string.Equals(((PropertyGroupDescription)groupdesc).PropertyName, "Category", StringComparison.InvariantCultureIgnoreCase))
                return result;
            var value = collectionViewGroup.Name as string;
            var backColor = string.Empty;
            var foreColor = string.Empty;
            string colorType = (string)parameter;
            // The map is fetched again on every conversion; a name missing from it, or a
            // non-string name, leaves both colours empty and the result transparent.
            Dictionary<string, string> groups = CategoryManager.DeserializeGroups();
            if (value != null && groups.ContainsKey(value))
            {
                foreColor = groups[value];
                backColor = groups[value];
            }
            // "BackColor" in any case selects the back colour, anything else (null included) the
            // fore colour; both hold the same map entry, so either choice gives the same brush.
            if (string.Equals(colorType, "BackColor", StringComparison.InvariantCultureIgnoreCase))
            {
                // The map value must be text BrushConverter accepts, such as "#FF0000" or "Red",
                // or ConvertFromString throws.
                if (!string.IsNullOrEmpty(backColor))
                    result = (new System.Windows.Media.BrushConverter().ConvertFromString(backColor) as System.Windows.Media.Brush);
            }
            else if (!string.IsNullOrEmpty(foreColor))
                result = (new System.Windows.Media.BrushConverter().ConvertFromString(foreColor) as System.Windows.Media.Brush);

            return result;

        }

        public object ConvertBack(object o, Type type, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();

        }
    }
}
