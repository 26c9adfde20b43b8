// The program's own string table, which the sources read but do not hold, written from its callers.
using System.Collections.Generic;

namespace Pelvera.DocKIT.Core
{
    internal static partial class Resources
    {
        /// <summary>The texts and SQL the registry service looks up by name.</summary>
        internal static partial class View
        {
            private static readonly Dictionary<string, string> texts = new Dictionary<string, string>
            {
                { "ApplicationName", "SQLiteRegistryService" },
                { "SqliteConnectionStringFormat", "Data Source={0};" },
                { "CheckIfTableExistsQueryFormat", "SELECT name FROM sqlite_master WHERE type = 'table' AND name = @tableName" },
                { "CheckIfTableExistsQueryTableNameParameter", "@tableName" },
                { "CommandHasBeenPerformedForFile", "The command has been performed: {0}" },
                { "InvalidBlocksScenarioEncountered", "A block of commands could not be run." },
                { "ItemExecuteCount", "ExecuteAsync" },
                { "ItemHydrateCount", "HydrateAsync" },
                { "ItemHydrationHasBeenCompletted", "All commands have been run." },
                { "ReadQueryExecutionRequest", "Read query requested." },
                { "RegistryOperationTitle", "Registry" },
                { "RegistryReadOperationErrorMessage", "The registry could not be read." },
                { "RegistryReadOperationRaceConditionMessage", "The registry was read while it was being written." },
                { "RegistryReadOperationTitle", "ReadAsync" },
                { "RegistrySqliteStoreConnectionObjectPreparationHasBeenCompleted", "The registry connection is open." },
                { "RegistrySqliteStoreCreationHasBeenCompleted", "The registry store has been created." },
                { "RegistryStoreDoesntAlreadyExist", "The registry store does not exist yet." }
            };

            internal static string GetString(string name)
            {
                string text;
                return texts.TryGetValue(name, out text) ? text : name;
            }
        }
    }
}
