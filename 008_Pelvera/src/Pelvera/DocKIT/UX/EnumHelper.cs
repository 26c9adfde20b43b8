using System;
using System.ComponentModel;
using System.Reflection;

namespace Pelvera.DocKIT.UX
{
    public static class EnumHelper
    {
        /// <summary>The text of a value's Description attribute, else its name.</summary>
        public static string GetDescription(Enum value)
        {
            FieldInfo field = value.GetType().GetField(value.ToString());
            DescriptionAttribute description = field?.GetCustomAttribute<DescriptionAttribute>();
            return description?.Description ?? value.ToString();
        }
    }
}
