// The filter screen's own names and texts, which its files read but do not hold, written from their callers.
namespace Pelvera.DocKIT.UX.ViewModel
{
    internal static partial class Constants
    {
        // The metadata file's column that holds each row's target path; it is never a filter property.
        internal const string TargetPathColumn = "TargetPath";
        // The value type of a date column.
        internal const string DateTime = "DateTime";
        internal const string DuplicateFilterConditionMessage = "The same filter condition is added more than once.";
    }

    public partial class FilterConditionViewModel
    {
        /// <summary>The category and type a metadata file's column carries in the filter pickers.</summary>
        private static class Dockit365Common
        {
            internal const string ComboBoxContentColumn = "Metadata Column";
            internal const string ComboBoxContentMetadataPreview = "Metadata Preview";
            // The marker of the entry picked in a row's list; the other entries hold an empty value.
            internal const string ComboBoxDefaultValues = "Selected";
        }

        private static class Dockit365Constants
        {
            internal const string COMPONENT = "DocKIT Migrator";
        }

        /// <summary>The Source of a mapping row that takes no value.</summary>
        private static class MigratorConstants
        {
            internal const string UNUSED = "Unused";
        }

        private static class Category
        {
            internal const string General = "General";
        }

        private static class LogContextNames
        {
            internal const string MigratorFilterCondition = "Migrator.FilterCondition";
        }

        private static class LogCategoryNames
        {
            internal const string Load = "Load";
        }
    }
}
