/*
 * Turns a field's kind string into an interpreter object that reads the field's schema XML and
 * properties and builds an anonymous object describing the field's settings. The two static
 * methods test the same kind strings in the same order. For every branch, the string that
 * GetFieldTypeForUpdatingTitle returns is the same string that the matching subclass stores in its
 * choices.APP member. Each subclass's InterpretAsync does its work on the thread pool through
 * Task.Run, reads optional schema attributes with fixed fallbacks, and assigns Result inside that
 * task. Callers must therefore await the task before reading Result.
 */
using System;
using System.Threading.Tasks;
using System.Xml.Linq;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineListReplicator
    {
        #region FieldType Helper

        private abstract partial class fieldTypeKindInterpreter
        {
            #region members

            /// <summary>
            /// Returns the kind string paired with the first constant that FieldTypeKind equals,
            /// falling back to one default string. Some inputs share a result: two kinds map to the
            /// choice string, three to the lookup string and two to the user string. A null field
            /// throws NullReferenceException on the first line.
            /// </summary>
            public static string GetFieldTypeForUpdatingTitle(ISPFieldInfo field) {
                string fieldTypeKind = field.FieldTypeKind;
                // The branch order here must stay in step with GetLiteral, so that a field's title
                // string and its interpreter's choices.APP value agree.
                if (fieldTypeKind == ata.huj()) { return ata.lsg(); }
                if (fieldTypeKind == ata.iyw()) { return ata.lse(); }
                if (fieldTypeKind == ata.iyt()) { return ata.lry(); }
                if (fieldTypeKind == ata.lbs() || fieldTypeKind == ata.lbt()) { return ata.lcf(); }
                if (fieldTypeKind == ata.ivu() || fieldTypeKind == ata.ivv() || fieldTypeKind == ata.lsh()) { return ata.llp(); }
                if (fieldTypeKind == ata.iza()) { return ata.lko(); }
                if (fieldTypeKind == ata.izb()) { return ata.lkn(); }
                if (fieldTypeKind == ata.hmb()) { return ata.lrv(); }
                if (fieldTypeKind == ata.lbu()) { return ata.lce(); }
                if (fieldTypeKind == ata.lsi()) { return ata.lrr(); }
                if (fieldTypeKind == ata.jdl()) { return ata.lrq(); }
                if (fieldTypeKind == ata.lsj()) { return ata.lrm(); }
                if (fieldTypeKind == ata.hxi() || fieldTypeKind == ata.hxj()) { return ata.lrl(); }
                // Reached for any kind that matches none of the constants above, and pairs with
                // fieldTypeKindGeneric in GetLiteral.
                return ata.lmz();
            }

            /// <summary>
            /// Creates a fresh interpreter for each call, with no caching, by testing the same
            /// constants in the same order as GetFieldTypeForUpdatingTitle. Adding or reordering a
            /// kind in one chain without the other breaks the pairing between the two.
            /// </summary>
            public static fieldTypeKindInterpreter GetLiteral(ISPFieldInfo field) {
                string fieldTypeKind = field.FieldTypeKind;
                if (fieldTypeKind == ata.huj()) { return new fieldTypeKindText(field); }
                if (fieldTypeKind == ata.iyw()) { return new fieldTypeKindTextMore(field); }
                if (fieldTypeKind == ata.iyt()) { return new fieldTypeKindDateTime(field); }
                if (fieldTypeKind == ata.lbs() || fieldTypeKind == ata.lbt()) { return new fieldTypeKindChoice(field); }
                if (fieldTypeKind == ata.ivu() || fieldTypeKind == ata.ivv() || fieldTypeKind == ata.lsh()) { return new fieldTypeKindLookup(field); }
                if (fieldTypeKind == ata.iza()) { return new fieldTypeKindNumber(field); }
                if (fieldTypeKind == ata.izb()) { return new fieldTypeKindCurrency(field); }
                if (fieldTypeKind == ata.hmb()) { return new fieldTypeKindMinimalTextMore(field); }
                if (fieldTypeKind == ata.lbu()) { return new fieldTypeKindMultiChoice(field); }
                if (fieldTypeKind == ata.lsi()) { return new fieldTypeKindGridChoice(field); }
                if (fieldTypeKind == ata.jdl()) { return new fieldTypeKindCalculated(field); }
                if (fieldTypeKind == ata.lsj()) { return new fieldTypeKindLocation(field); }
                if (fieldTypeKind == ata.hxi() || fieldTypeKind == ata.hxj()) { return new fieldTypeKindUser(field); }
                // Any unmatched kind gets the generic interpreter, which emits only common
                // properties plus internalName.
                return new fieldTypeKindGeneric(field);
            }

            #endregion members

            #region properties

            /// <summary>
            /// The field whose SchemaXml and properties every subclass reads. The private setter
            /// means only code in this base class can assign it.
            /// </summary>
            protected internal ISPFieldInfo Field { get; private set; }

            /// <summary>
            /// Copied into the type member of every subclass's result. It is an int, whereas
            /// ISPFieldInfo.FieldTypeKind is a string.
            /// </summary>
            protected internal int FieldTypeKind { get; protected set; }

            /// <summary>
            /// Holds null until the task returned by InterpretAsync has run. After that it holds an
            /// anonymous object whose shape differs per subclass, so it can only be consumed as
            /// object, for example by reflection or serialization.
            /// </summary>
            protected internal object Result { get; protected set; }

            public bool IsMerge { get; set; }

            #endregion properties
        }

        private sealed class fieldTypeKindText : fieldTypeKindInterpreter
        {
            public fieldTypeKindText(ISPFieldInfo field) : base(field) {
            }
            /// <summary>
            /// Parses SchemaXml inside the task. Malformed XML raises XmlException, and a
            /// non-numeric length attribute raises FormatException; both surface when the task is
            /// awaited, and Result stays unset.
            /// </summary>
            protected override Task InterpretAsync() {
                return Task.Run(() => {
                    XElement root = XElement.Parse(Field.SchemaXml);

                    // Used when the schema has no length attribute. For example, a value of "100"
                    // gives maximumLength 100, while a missing attribute gives 255.
                    int maxLength = 255;
                    if (root.Attribute(ata.lsf()) != null) {
                        maxLength = Convert.ToInt32(root.Attribute(ata.lsf()).Value);
                    }

                    // Reads the validation pair from the same parsed root, so the schema is parsed
                    // only once per call.
                    FieldValidation validations = FieldValidation.GetValidationFormulas(root);
                    string DisplayName = Field.DisplayName;
                    // The anonymous member names become the property names of the result, so
                    // anything that reads them by name depends on the exact spelling, including
                    // validationMesage.
                    this.Result = new
                    {
                        choices = new { APP = ata.lsg() },
                        defaultValue = Field.DefaultValue,
                        description = Field.Description,
                        type = FieldTypeKind,
                        hidden = Field.Hidden,
                        isReadOnly = Field.ReadOnlyField,
                        required = Field.Required,
                        title = DisplayName,
                        indexed = Field.Indexed,
                        maximumLength = maxLength,
                        validationFormula = validations.ValidationFormula,
                        validationMesage = validations.ValidationMessage,
                    };
                });
            }
        }

        private sealed class fieldTypeKindTextMore : fieldTypeKindInterpreter
        {
            public fieldTypeKindTextMore(ISPFieldInfo field) : base(field) {
            }

            /// <summary>
            /// Reads five optional schema attributes. Each one keeps its zero or false default when
            /// absent.
            /// </summary>
            protected override Task InterpretAsync() {
                return Task.Run(() => {
                    int rows = 0;

                    bool appendOnly = false;
                    bool allowHyperlink = false;
                    bool unlimitedLength = false;
                    bool richText = false;

                    // Convert.ToBoolean below accepts "true" or "false" in any letter case, but
                    // throws FormatException on text such as "1" or "yes". The failure surfaces
                    // when the task is awaited.
                    XElement root = XElement.Parse(Field.SchemaXml);

                    if (root.Attribute(ata.lrz()) != null) {
                        // numberOfRows stays 0 when the schema does not specify a row count.
                        rows = Convert.ToInt32(root.Attribute(ata.lrz()).Value);
                    }
                    if (root.Attribute(ata.lsa()) != null) {
                        allowHyperlink = Convert.ToBoolean(root.Attribute(ata.lsa()).Value);
                    }
                    if (root.Attribute(ata.lsb()) != null) {
                        appendOnly = Convert.ToBoolean(root.Attribute(ata.lsb()).Value);
                    }
                    if (root.Attribute(ata.lsc()) != null) {
                        unlimitedLength = Convert.ToBoolean(root.Attribute(ata.lsc()).Value);
                    }
                    if (root.Attribute(ata.lsd()) != null) {
                        richText = Convert.ToBoolean(root.Attribute(ata.lsd()).Value);
                    }

                    string DisplayName = Field.DisplayName;
                    // Unlike the single-line text interpreter, this result carries no validation
                    // members and no maximum length.
                    this.Result = new
                    {
                        choices = new { APP = ata.lse() },
                        defaultValue = Field.DefaultValue,
                        description = Field.Description,
                        type = FieldTypeKind,
                        hidden = Field.Hidden,
                        isReadOnly = Field.ReadOnlyField,
                        required = Field.Required,
                        title = DisplayName,
                        indexed = Field.Indexed,
                        numberOfRows = rows,
                        allowHyperLink = true,
                        allowHyperlink = allowHyperlink,
                        isRichText = richText,
                        unlimitedLength = unlimitedLength,
                        appendOnly = appendOnly
                    };
                });
            }
        }

        private sealed class fieldTypeKindDateTime : fieldTypeKindInterpreter
        {
            public fieldTypeKindDateTime(ISPFieldInfo field) : base(field) {
            }

            /// <summary>
            /// Derives a two-valued format from one schema attribute and adds fixed display and
            /// calendar settings.
            /// </summary>
            protected override Task InterpretAsync() {
                return Task.Run(() => {
                    XElement root = XElement.Parse(Field.SchemaXml);

                    int format = 0;
                    if (root.Attribute(ata.lrn()) != null) {
                        // Yields 0 when the attribute equals the lro constant and 1 for any other
                        // value. A missing attribute also leaves 0, so an absent attribute and a
                        // matching one give the same format.
                        format = root.Attribute(ata.lrn()).Value == ata.lro() ? 0 : 1;
                    }

                    FieldValidation validations = FieldValidation.GetValidationFormulas(root);
                    string DisplayName = Field.DisplayName;
                    // friendlyDisplayFormat and calendarType are fixed constants here and do not
                    // come from the schema.
                    this.Result = new
                    {
                        choices = new { APP = ata.lry() },
                        defaultValue = Field.DefaultValue,
                        description = Field.Description,
                        type = FieldTypeKind,
                        hidden = Field.Hidden,
                        indexed = Field.Indexed,
                        isReadOnly = Field.ReadOnlyField,
                        required = Field.Required,
                        title = DisplayName,
                        format = format,
                        friendlyDisplayFormat = 2,
                        calendarType = 1,
                        validationFormula = validations.ValidationFormula,
                        validationMesage = validations.ValidationMessage
                    };
                });
            }
        }

        private sealed class fieldTypeKindChoice : fieldTypeKindInterpreter
        {
            public fieldTypeKindChoice(ISPFieldInfo field) : base(field) {
            }

            /// <summary>
            /// Builds a choice result whose format is decided by comparing a display attribute
            /// against the lrx constant.
            /// </summary>
            protected override Task InterpretAsync() {
                return Task.Run(() => {
                    XElement root = XElement.Parse(Field.SchemaXml);

                    // Seeded with the same constant that the format test compares against, so a
                    // missing attribute gives format 0.
                    string displayType = ata.lrx();

                    if (root.Attribute(ata.lrn()) != null) {
                        displayType = root.Attribute(ata.lrn()).Value;
                    }

                    FieldValidation validations = FieldValidation.GetValidationFormulas(root);
                    string DisplayName = Field.DisplayName;
                    // The choices list is taken from Field.Choices as it stands. The mapping
                    // string lcg is shared with the multi-choice and grid-choice interpreters.
                    this.Result = new
                    {
                        choices = new { APP = ata.lcf() },
                        defaultValue = Field.DefaultValue,
                        description = Field.Description,
                        type = FieldTypeKind,
                        hidden = Field.Hidden,
                        indexed = Field.Indexed,
                        isReadOnly = Field.ReadOnlyField,
                        required = Field.Required,
                        title = DisplayName,
                        choiceSettings = new { mappings = new { APP = ata.lcg() }, choices = Field.Choices },
                        fillInChoice = Field.FillInChoice,
                        format = displayType == ata.lrx() ? 0 : 1,
                        validationFormula = validations.ValidationFormula,
                        validationMesage = validations.ValidationMessage
                    };
                });
            }
        }

        private sealed class fieldTypeKindLookup : fieldTypeKindInterpreter
        {
            public fieldTypeKindLookup(ISPFieldInfo field) : base(field) {
            }

            /// <summary>
            /// Reads the multiple-values flag and a relationship string from the schema, then turns
            /// the string into a small integer code.
            /// </summary>
            protected override Task InterpretAsync() {
                return Task.Run(() => {
                    XElement rootElement = XElement.Parse(Field.SchemaXml);
                    bool allowMultipleValues = false;
                    if (rootElement.Attribute(ata.lll()) != null) {
                        // Throws FormatException for any value that Boolean parsing rejects; a
                        // missing attribute leaves false.
                        allowMultipleValues = Convert.ToBoolean(rootElement.Attribute(ata.lll()).Value);
                    }

                    int lookupFieldType = 0;
                    string lookupFieldChoices = string.Empty;
                    if (rootElement.Attribute(ata.llm()) != null) {
                        lookupFieldChoices = rootElement.Attribute(ata.llm()).Value;
                    }
                    // The lln constant gives 2 and llo gives 1. Any other value gives 0, and a
                    // missing attribute is compared as the empty string.
                    if (lookupFieldChoices == ata.lln()) { lookupFieldType = 2; } else if (lookupFieldChoices == ata.llo()) { lookupFieldType = 1; } else { lookupFieldType = 0; }
                    string DisplayName = Field.DisplayName;
                    // allowUnlimitedValues is always false here, whatever the schema says. list
                    // and showField come straight from the field's lookup properties.
                    this.Result = new
                    {
                        choices = new { APP = ata.llp() },
                        defaultValue = Field.DefaultValue,
                        description = Field.Description,
                        type = FieldTypeKind,
                        hidden = Field.Hidden,
                        isReadOnly = Field.ReadOnlyField,
                        required = Field.Required,
                        title = DisplayName,
                        indexed = Field.Indexed,
                        allowUnlimitedValues = false,
                        allowMultipleValues = allowMultipleValues,
                        showField = Field.LookupShowField,
                        list = Field.LookupListID,
                        relationship = lookupFieldType
                    };
                });
            }
        }
        private sealed class fieldTypeKindNumber : fieldTypeKindInterpreter
        {
            public fieldTypeKindNumber(ISPFieldInfo field) : base(field) {
            }

            /// <summary>
            /// Normalizes the default value through decimal before building a result with
            /// validation members.
            /// </summary>
            protected override Task InterpretAsync() {
                return Task.Run(() => {
                    XElement rootElement = XElement.Parse(Field.SchemaXml);
                    // A null or empty default becomes "". Otherwise the text is parsed and
                    // reformatted with the current culture; for example, "5.50" under an en-US
                    // culture stays "5.50" because decimal keeps trailing zeros. Non-numeric text
                    // throws FormatException.
                    string defaultValue = string.IsNullOrEmpty(Field.DefaultValue) ? "" : Convert.ToDecimal(Field.DefaultValue).ToString();
                    double minValue = double.MinValue;
                    double maxValue = double.MaxValue;

                    if (rootElement.Attribute(ata.mym()) != null) {
                        minValue = Convert.ToDouble(rootElement.Attribute(ata.mym()).Value);
                    }
                    if (rootElement.Attribute(ata.lkm()) != null) {
                        maxValue = Convert.ToDouble(rootElement.Attribute(ata.lkm()).Value);
                    }
                    FieldValidation validations = FieldValidation.GetValidationFormulas(rootElement);
                    string DisplayName = Field.DisplayName;
                    // Of all the results, only this one uses the normalized defaultValue; the
                    // others pass Field.DefaultValue through unchanged.
                    this.Result = new
                    {
                        choices = new { APP = ata.lko() },
                        defaultValue = defaultValue,
                        description = Field.Description,
                        type = FieldTypeKind,
                        hidden = Field.Hidden,
                        indexed = Field.Indexed,
                        isReadOnly = Field.ReadOnlyField,
                        required = Field.Required,
                        title = DisplayName,
                        validationFormula = validations.ValidationFormula,
                        validationMesage = validations.ValidationMessage,
                    };
                });
            }
        }

        private sealed class fieldTypeKindCurrency : fieldTypeKindInterpreter
        {
            public fieldTypeKindCurrency(ISPFieldInfo field) : base(field) {
            }

            /// <summary>
            /// Reads a locale id, defaulting to 1033, plus the validation pair, and emits a
            /// currency result.
            /// </summary>
            protected override Task InterpretAsync() {
                return Task.Run(() => {
                    XElement rootElement = XElement.Parse(Field.SchemaXml);
                    int localeId = 1033;
                    double minValue = double.MinValue;
                    double maxValue = double.MaxValue;
                    if (rootElement.Attribute(ata.mym()) != null) {
                        minValue = Convert.ToDouble(rootElement.Attribute(ata.mym()).Value);
                    }
                    if (rootElement.Attribute(ata.lkm()) != null) {
                        maxValue = Convert.ToDouble(rootElement.Attribute(ata.lkm()).Value);
                    }
                    if (rootElement.Attribute(ata.lrw()) != null) {
                        // A non-numeric locale attribute throws FormatException when the task is
                        // awaited.
                        localeId = Convert.ToInt32(rootElement.Attribute(ata.lrw()).Value);
                    }
                    FieldValidation validations = FieldValidation.GetValidationFormulas(rootElement);
                    string DisplayName = Field.DisplayName;
                    // The locale appears as CurrencyLocaleId, the only member name in these
                    // results that starts with a capital letter.
                    this.Result = new
                    {
                        choices = new { APP = ata.lkn() },
                        defaultValue = Field.DefaultValue,
                        description = Field.Description,
                        type = FieldTypeKind,
                        hidden = Field.Hidden,
                        indexed = Field.Indexed,
                        isReadOnly = Field.ReadOnlyField,
                        required = Field.Required,
                        title = DisplayName,
                        CurrencyLocaleId = localeId,
                        validationFormula = validations.ValidationFormula,
                        validationMesage = validations.ValidationMessage,
                    };
                });
            }
        }

        private sealed class fieldTypeKindMultiChoice : fieldTypeKindInterpreter
        {
            public fieldTypeKindMultiChoice(ISPFieldInfo field) : base(field) {
            }

            /// <summary>
            /// Builds its result without parsing SchemaXml, so malformed XML cannot fail here.
            /// Unlike the single-choice interpreter, it emits no format or validation members.
            /// </summary>
            protected override Task InterpretAsync() {
                return Task.Run(() => {
                    string DisplayName = Field.DisplayName;
                    this.Result = new
                    {
                        choices = new { APP = ata.lce() },
                        defaultValue = Field.DefaultValue,
                        description = Field.Description,
                        type = FieldTypeKind,
                        hidden = Field.Hidden,
                        indexed = Field.Indexed,
                        isReadOnly = Field.ReadOnlyField,
                        required = Field.Required,
                        title = DisplayName,
                        choiceSettings = new { mappings = new { APP = ata.lcg() }, choices = Field.Choices },
                        fillInChoice = Field.FillInChoice
                    };
                });
            }
        }

        private sealed class fieldTypeKindGridChoice : fieldTypeKindInterpreter
        {
            public fieldTypeKindGridChoice(ISPFieldInfo field) : base(field) {
            }

            /// <summary>
            /// Only choices, fillInChoice and the common properties come from the field. The grid
            /// range texts come from constants, and the start, end and range numbers are fixed at
            /// 1, 3 and 3.
            /// </summary>
            protected override Task InterpretAsync() {
                return Task.Run(() => {
                    string DisplayName = Field.DisplayName;
                    // gridNotApplicableText is always empty, whatever the field defines.
                    this.Result = new
                    {
                        choices = new { APP = ata.lrr() },
                        defaultValue = Field.DefaultValue,
                        description = Field.Description,
                        type = FieldTypeKind,
                        hidden = Field.Hidden,
                        indexed = Field.Indexed,
                        isReadOnly = Field.ReadOnlyField,
                        required = Field.Required,
                        title = DisplayName,
                        choiceSettings = new { mappings = new { APP = ata.lcg() }, choices = Field.Choices },
                        fillInChoice = Field.FillInChoice,
                        gridTextRangeLow = ata.lrs(),
                        gridStartNumber = 1,
                        gridEndNumber = 3,
                        gridTextRangeAverage = ata.lrt(),
                        gridTextRangeHigh = ata.lru(),
                        gridNumberRange = 3,
                        gridNotApplicableText = ""
                    };
                });
            }
        }

        private sealed class fieldTypeKindCalculated : fieldTypeKindInterpreter
        {
            public fieldTypeKindCalculated(ISPFieldInfo field) : base(field) {
            }

            /// <summary>
            /// Combines a format flag, an output type, a percentage flag and the formula text read
            /// from the schema.
            /// </summary>
            protected override Task InterpretAsync() {
                return Task.Run(() => {
                    XElement rootElement = XElement.Parse(Field.SchemaXml);

                    int format = 0;
                    if (rootElement.Attribute(ata.lrn()) != null) {
                        // Uses the same rule as the date-time interpreter: the lro constant gives
                        // 0, any other value gives 1, and absence gives 0.
                        format = rootElement.Attribute(ata.lrn()).Value == ata.lro() ? 0 : 1;
                    }

                    // Left at 0 when the schema has no output-type attribute. Otherwise the
                    // attribute text is converted by ParseFieldTypeKind.
                    int outputType = 0;
                    if (rootElement.Attribute(ata.lrp()) != null) {
                        outputType = ParseFieldTypeKind(rootElement.Attribute(ata.lrp()).Value);
                    }

                    bool showAsPercentage = false;
                    if (rootElement.Attribute(ata.lkl()) != null) {
                        // TryParse sets showAsPercentage to false when the text does not parse, so
                        // a bad value never throws. This differs from the Convert.ToBoolean calls
                        // in the other interpreters.
                        Boolean.TryParse(rootElement.Attribute(ata.lkl()).Value, out showAsPercentage);
                    }

                    string calculatedFormatString = string.Empty;
                    // The formula comes from FieldValidation rather than from a Field property,
                    // and it is emitted as the formula member.
                    calculatedFormatString = FieldValidation.GetCalculatedColumnFormula(rootElement);

                    string DisplayName = Field.DisplayName;
                    this.Result = new
                    {
                        choices = new { APP = ata.lrq() },
                        defaultValue = Field.DefaultValue,
                        description = Field.Description,
                        type = FieldTypeKind,
                        hidden = Field.Hidden,
                        indexed = Field.Indexed,
                        isReadOnly = Field.ReadOnlyField,
                        required = Field.Required,
                        title = DisplayName,
                        outputType = outputType,
                        format = format,
                        showAsPercentage = showAsPercentage,
                        formula = calculatedFormatString
                    };
                });
            }
        }

        private sealed class fieldTypeKindLocation : fieldTypeKindInterpreter
        {
            public fieldTypeKindLocation(ISPFieldInfo field) : base(field) {
            }

            /// <summary>
            /// Builds its result without reading the schema; isGroup is always false.
            /// </summary>
            protected override Task InterpretAsync() {
                return Task.Run(() => {
                    string DisplayName = Field.DisplayName;
                    this.Result = new
                    {
                        choices = new { APP = ata.lrm() },
                        defaultValue = Field.DefaultValue,
                        description = Field.Description,
                        type = FieldTypeKind,
                        hidden = Field.Hidden,
                        indexed = Field.Indexed,
                        isReadOnly = Field.ReadOnlyField,
                        required = Field.Required,
                        title = DisplayName,
                        isGroup = false
                    };
                });
            }
        }

        private sealed class fieldTypeKindMinimalTextMore : fieldTypeKindInterpreter
        {
            public fieldTypeKindMinimalTextMore(ISPFieldInfo field) : base(field) {
            }

            /// <summary>
            /// Reads one schema attribute into a two-valued format for the multi-line text variant.
            /// </summary>
            protected override Task InterpretAsync() {
                return Task.Run(() => {
                    XElement rootElement = XElement.Parse(Field.SchemaXml);

                    int format = 0;
                    if (rootElement.Attribute(ata.lrn()) != null) {
                        // The mapping is the reverse of the date-time rule: format is 1 only when
                        // the attribute equals the iyy constant, and 0 otherwise or when the
                        // attribute is absent.
                        format = rootElement.Attribute(ata.lrn()).Value == ata.iyy() ? 1 : 0;
                    }

                    string DisplayName = Field.DisplayName;
                    this.Result = new
                    {
                        choices = new { APP = ata.lrv() },
                        defaultValue = Field.DefaultValue,
                        description = Field.Description,
                        type = FieldTypeKind,
                        hidden = Field.Hidden,
                        indexed = Field.Indexed,
                        isReadOnly = Field.ReadOnlyField,
                        required = Field.Required,
                        title = DisplayName,
                        format = format
                    };
                });
            }
        }

        private sealed class fieldTypeKindUser : fieldTypeKindInterpreter
        {
            public fieldTypeKindUser(ISPFieldInfo field) : base(field) {
            }

            /// <summary>
            /// Reads the multiple-values flag and a selection-mode attribute, then adds fixed
            /// presence and display settings.
            /// </summary>
            protected override Task InterpretAsync() {
                return Task.Run(() => {
                    XElement rootElement = XElement.Parse(Field.SchemaXml);
                    bool allowMultipleValues = false;
                    if (rootElement.Attribute(ata.lll()) != null) {
                        // Parsed exactly as in the lookup interpreter, so the same FormatException
                        // rule applies.
                        allowMultipleValues = Convert.ToBoolean(rootElement.Attribute(ata.lll()).Value);
                    }

                    int selectionMode = 0;
                    if (rootElement.Attribute(ata.myn()) != null) {
                        // selectionMode is 1 only when the myn attribute equals the lrk constant;
                        // any other value, or a missing attribute, gives 0.
                        selectionMode = rootElement.Attribute(ata.myn()).Value == ata.lrk() ? 1 : 0;
                    }

                    string DisplayName = Field.DisplayName;
                    // showFieldOption is fixed at 24, and presence and allowDisplay are always
                    // true, whatever the schema holds.
                    this.Result = new
                    {
                        choices = new { APP = ata.lrl() },
                        defaultValue = Field.DefaultValue,
                        description = Field.Description,
                        type = FieldTypeKind,
                        hidden = Field.Hidden,
                        indexed = Field.Indexed,
                        isReadOnly = Field.ReadOnlyField,
                        required = Field.Required,
                        title = DisplayName,
                        allowMultipleValues = allowMultipleValues,
                        showFieldOption = 24,
                        selectionMode = selectionMode,
                        presence = true,
                        allowDisplay = true
                    };
                });
            }
        }

        private sealed class fieldTypeKindGeneric : fieldTypeKindInterpreter
        {
            public fieldTypeKindGeneric(ISPFieldInfo field) : base(field) {
            }

            /// <summary>
            /// The fallback for unrecognized kinds. It reads no schema, and it is the only
            /// interpreter whose result includes internalName.
            /// </summary>
            protected override Task InterpretAsync() {
                return Task.Run(() => {
                    string DisplayName = Field.DisplayName;
                    this.Result = new
                    {
                        choices = new { APP = ata.lmz() },
                        defaultValue = Field.DefaultValue,
                        description = Field.Description,
                        type = FieldTypeKind,
                        hidden = Field.Hidden,
                        isReadOnly = Field.ReadOnlyField,
                        required = Field.Required,
                        indexed = Field.Indexed,
                        internalName = Field.InternalName,
                        title = DisplayName
                    };
                });
            }
        }

        private sealed partial class FieldValidation
        {
            /// <summary>
            /// Paired with ValidationFormula, this is copied into the validationMesage member by
            /// five interpreters: text, date-time, choice, number and currency.
            /// </summary>
            public string ValidationMessage { get; set; }

            /// <summary>
            /// Emitted as validationFormula by those same five interpreters. The lookup,
            /// multi-choice, grid-choice, calculated, location, minimal multi-line text, user and
            /// generic results do not carry it.
            /// </summary>
            public string ValidationFormula { get; set; }
        }

        #endregion FieldType Helper
    }
}
