/*
 * Two XML types for web part handling, each with nested enums. WebParts stores its choices as
 * attributes; BulkWebParts holds a single include-or-ignore option.
 */
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [XmlType("WebParts", Namespace = "http://schemas.pelvera.com/dockit365/WebParts/")]
    public class WebParts
    {
        /// <summary>
        /// The five WebpartOptions fields have no initializer, so they start at Migrate, the enum's
        /// zero value, while optionType starts at Both and webPartAction at Retain.
        /// </summary>
        [XmlAttribute]
        public WebpartOptions option;
        [XmlAttribute]
        public WebpartOptions landingPage;
        [XmlAttribute]
        public WebpartOptions pageWebparts;
        [XmlAttribute]
        public WebpartOptions listViewWebparts;
        [XmlAttribute]
        public WebpartOptions formWebparts;
        [XmlAttribute]
        public WebpartOptionsType optionType = WebpartOptionsType.Both;
        [XmlAttribute]
        public ExistingWebpartSettings webPartAction = ExistingWebpartSettings.Retain;

        /// <summary>
        /// Enum values are written by member name, so renaming a member breaks saved files.
        /// </summary>
        public enum WebpartOptions
        {
            Migrate,
            DoNotMigrate
        }

        public enum ExistingWebpartSettings
        {
            Close,
            Replace,
            Retain
        }

        public enum WebpartOptionsType
        {
            Site,
            List,
            Both,
            None
        }
    }

    [XmlType("BulkWebParts", Namespace = "http://schemas.pelvera.com/dockit365/BulkWebParts/")]
    public class BulkWebParts
    {
        /// <summary>
        /// Starts at Include, the enum's zero value.
        /// </summary>
        [XmlAttribute]
        public WebPartOption option;

        public enum WebPartOption
        {
            Include,
            Ignore
        }
    }
}
