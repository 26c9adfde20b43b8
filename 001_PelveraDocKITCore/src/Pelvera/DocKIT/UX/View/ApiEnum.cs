using System;
using System.ComponentModel;
using System.Reflection;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>The REST addresses, bodies' types and schema names the list field step uses.</summary>
    public enum ApiEnum
    {
        [Description("{0}/_api/web")] GetWeb,
        [Description("//*[local-name()='properties']")] Element,
        [Description("*[local-name()='ServerRelativeUrl']")] ServerRelativeURL,
        [Description("{0}/_api/web/GetList('{0}')")] GetList,
        [Description("*[local-name()='Id']")] Id,
        [Description("ObjectIdentity")] ObjectIdentity,
        [Description("SP.XmlSchemaFieldCreationInformation")] FieldCreationInformation,
        [Description("{0}/_api/web/lists('{1}')/fields/CreateFieldAsXml")] CreateField,
        [Description("{0}/_api/web/fields")] AddField,
        [Description("{0}/_api/web/fields/GetByInternalNameOrTitle('{1}')")] GetField,
        [Description("SetUserRange")] SetUserRange,
        [Description("Min")] StaticMinValue,
        [Description("Max")] StaticMaxValue,
        [Description("SP.FieldNumber")] NumberFieldType,
        [Description("SP.FieldCurrency")] CurrencyFieldType
    }

    /// <summary>The section of the log a list step's entries go under.</summary>
    public enum WriteLogSection
    {
        [Description("List")] List
    }

    public static class EnumDescriptions
    {
        /// <summary>The member's Description, or its name when it has none.</summary>
        public static string ToDescription(this Enum value)
        {
            FieldInfo member = value.GetType().GetField(value.ToString());
            return member?.GetCustomAttribute<DescriptionAttribute>()?.Description ?? value.ToString();
        }
    }
}
