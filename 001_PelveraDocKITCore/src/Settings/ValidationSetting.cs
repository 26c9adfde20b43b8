/*
 * Holds the chosen validator types as an XML list, empty by default, each written as a
 * SelectedValidation element.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [XmlType("ValidationSettings")]
    public class ValidationSetting
    {
        [XmlArray("SelectedValidations")]
        [XmlArrayItem("SelectedValidation")]
        public List<ValidatorType> SelectedValidations = new List<ValidatorType>();
    }
}
