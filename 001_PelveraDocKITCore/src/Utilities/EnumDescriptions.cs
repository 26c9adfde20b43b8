using System;
using System.ComponentModel;

namespace Pelvera.DocKIT.Core.Utilities
{
    /// <summary>An enum value's Description text, and the value a Description text names.</summary>
    public static class EnumDescriptions
    {
        public static string DescriptionValue<T>(this T source)
        {
            var field = source.GetType().GetField(source.ToString());
            var attribute = field == null ? null : Attribute.GetCustomAttribute(field, typeof(DescriptionAttribute)) as DescriptionAttribute;
            return attribute != null ? attribute.Description : source.ToString();
        }

        /// <summary>A field's Description is compared, or its name where it has none; with no match, default(T).</summary>
        public static T GetValueFromDescription<T>(this string description)
        {
            foreach (var field in typeof(T).GetFields(System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static))
            {
                var attribute = Attribute.GetCustomAttribute(field, typeof(DescriptionAttribute)) as DescriptionAttribute;
                if (attribute != null ? attribute.Description == description : field.Name == description)
                    return (T)field.GetValue(null);
            }
            return default(T);
        }
    }
}
