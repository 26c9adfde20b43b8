// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    public static partial class Constants
    {
        /// <summary>The filter screens' texts: the connector a row joins with, and log messages.</summary>
        public static class String
        {
            /// <summary>The connector combo box's text for rows joined with AND.</summary>
            public const string LogicalAnd = "AND";

            public static class LogMessages
            {
                public const string LoadingFilterConditionAsync = "Loading filter condition";
            }
        }
    }
}
