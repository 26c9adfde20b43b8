using Newtonsoft.Json;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>A REST request body whose content goes under "parameters".</summary>
    public class RestRequest<TParameters>
    {
        public RestRequest(TParameters parameters) { Parameters = parameters; }

        [JsonProperty("parameters")]
        public TParameters Parameters { get; }
    }

    /// <summary>The "__metadata" of a REST body: the type of the object it describes.</summary>
    public class RestMetadata<TType>
    {
        public RestMetadata(TType type) { Type = type; }

        [JsonProperty("type")]
        public TType Type { get; }
    }

    /// <summary>A column created from its schema: metadata, creation options and the schema XML.</summary>
    public class RestFieldParameters<TMetadata, TOptions, TSchemaXml>
    {
        public RestFieldParameters(TMetadata metadata, TOptions options, TSchemaXml schemaXml)
        {
            Metadata = metadata;
            Options = options;
            SchemaXml = schemaXml;
        }

        [JsonProperty("__metadata")]
        public TMetadata Metadata { get; }
        public TOptions Options { get; }
        public TSchemaXml SchemaXml { get; }
    }

    /// <summary>A lookup column created from its properties: required, kind, title, the list and the column it looks up.</summary>
    public class RestLookupFieldParameters<TMetadata, TRequired, TKind, TTitle, TListId, TShowField>
    {
        public RestLookupFieldParameters(TMetadata metadata, TRequired required, TKind fieldTypeKind, TTitle title, TListId lookupListId, TShowField lookupFieldName)
        {
            Metadata = metadata;
            Required = required;
            FieldTypeKind = fieldTypeKind;
            Title = title;
            LookupListId = lookupListId;
            LookupFieldName = lookupFieldName;
        }

        [JsonProperty("__metadata")]
        public TMetadata Metadata { get; }
        public TRequired Required { get; }
        public TKind FieldTypeKind { get; }
        public TTitle Title { get; }
        public TListId LookupListId { get; }
        public TShowField LookupFieldName { get; }
    }

    /// <summary>The settings a created lookup column is updated with.</summary>
    public class RestLookupFieldUpdate<TMetadata, TKind, TDescription, THidden, TReadOnly, TRequired, TMultiple, TUnique, TSelection>
    {
        public RestLookupFieldUpdate(TMetadata metadata, TKind fieldTypeKind, TDescription description, THidden hidden, TReadOnly readOnlyField, TRequired required, TMultiple allowMultipleValues, TUnique enforceUniqueValues, TSelection selectionMode)
        {
            Metadata = metadata;
            FieldTypeKind = fieldTypeKind;
            Description = description;
            Hidden = hidden;
            ReadOnlyField = readOnlyField;
            Required = required;
            AllowMultipleValues = allowMultipleValues;
            EnforceUniqueValues = enforceUniqueValues;
            SelectionMode = selectionMode;
        }

        [JsonProperty("__metadata")]
        public TMetadata Metadata { get; }
        public TKind FieldTypeKind { get; }
        public TDescription Description { get; }
        public THidden Hidden { get; }
        public TReadOnly ReadOnlyField { get; }
        public TRequired Required { get; }
        public TMultiple AllowMultipleValues { get; }
        public TUnique EnforceUniqueValues { get; }
        public TSelection SelectionMode { get; }
    }
}

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>A number or currency column's range and uniqueness, as a merge sets them.</summary>
    public class ContentRangeUpdatePayload<TMetadata, TMaximum, TMinimum, TUnique>
    {
        public ContentRangeUpdatePayload(TMetadata metadata, TMaximum maximumValue, TMinimum minimumValue, TUnique enforceUniqueValues)
        {
            Metadata = metadata;
            MaximumValue = maximumValue;
            MinimumValue = minimumValue;
            EnforceUniqueValues = enforceUniqueValues;
        }

        [JsonProperty("__metadata")]
        public TMetadata Metadata { get; }
        public TMaximum MaximumValue { get; }
        public TMinimum MinimumValue { get; }
        public TUnique EnforceUniqueValues { get; }
    }

    /// <summary>A column's title, as a merge sets it.</summary>
    public class TitleUpdatePayload<TMetadata, TTitle>
    {
        public TitleUpdatePayload(TMetadata metadata, TTitle title)
        {
            Metadata = metadata;
            Title = title;
        }

        [JsonProperty("__metadata")]
        public TMetadata Metadata { get; }
        public TTitle Title { get; }
    }

    /// <summary>The column kinds the list field step treats apart, by their type names.</summary>
    public static class BuiltInFieldTypes
    {
        public const string Number = "Number";
        public const string Currency = "Currency";
    }
}
