/*
 * Carries the source and target web, list and list item identity of one file, filled column by
 * column from a database row. The constructor sets every string to empty and the list type to
 * zero, so an instance that is never read, or whose read fails early, holds no nulls. ReadEntity
 * pulls each value by column name, and any exception during the read is logged and swallowed
 * rather than passed to the caller.
 */
using System;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;

namespace Pelvera.DocKIT.Core.Azure
{
    /// <summary>
    /// Implements the entity-reading interface, so code holding a data reader positioned on a row
    /// can call ReadEntity to fill a new instance.
    /// </summary>
    public class FileWebPartInformation : ISQLiteEntityReadable
    {
        public string SourceWebId { get; set; }

        public string SourceWebUrl { get; set; }

        public string SourceWebTitle { get; set; }

        public string TargetWebId { get; set; }

        public string TargetWebTitle { get; set; }

        public string TargetWebUrl { get; set; }

        public string SourceListId { get; set; }

        public string SourceListUrl { get; set; }

        public string SourceListTitle { get; set; }

        /// <summary>
        /// The only non-string value; it is read with GetInt32, so the column must hold an integer.
        /// </summary>
        public int SourceListType { get; set; }

        public string TargetListId { get; set; }

        public string TargetListUrl { get; set; }

        public string TargetListTitle { get; set; }

        public string SourceListItemId { get; set; }

        public string SourceListItemUrl { get; set; }

        public string SourceListItemName { get; set; }

        public string TargetListItemId { get; set; }

        public string TargetListItemUrl { get; set; }

        public string TargetListItemName { get; set; }

        public string SourceListItemRelativeUrl { get; set; }

        public string TargetListItemRelativeUrl { get; set; }

        /// <summary>
        /// Empty strings rather than null let callers compare or concatenate these values without
        /// null checks, even when ReadEntity has not run or stopped early.
        /// </summary>
        public FileWebPartInformation()
        {
            this.SourceWebId = string.Empty;
            this.SourceWebUrl = string.Empty;
            this.SourceWebTitle = string.Empty;
            this.TargetWebId = string.Empty;
            this.TargetWebTitle = string.Empty;
            this.TargetWebUrl = string.Empty;
            this.SourceListId = string.Empty;
            this.SourceListUrl = string.Empty;
            this.SourceListTitle = string.Empty;
            this.SourceListType = 0;
            this.TargetListId = string.Empty;
            this.TargetListUrl = string.Empty;
            this.TargetListTitle = string.Empty;
            this.SourceListItemId = string.Empty;
            this.SourceListItemUrl = string.Empty;
            this.SourceListItemName = string.Empty;
            this.TargetListItemId = string.Empty;
            this.TargetListItemUrl = string.Empty;
            this.TargetListItemName = string.Empty;
            this.SourceListItemRelativeUrl = string.Empty;
            this.TargetListItemRelativeUrl = string.Empty;
        }

        /// <summary>
        /// Reads the reader's current row and does not advance it, so the caller must already have
        /// called Read. Each column is looked up by name with GetOrdinal, so column order in the
        /// result does not matter, but a missing column name throws.
        /// </summary>
        public void ReadEntity(System.Data.Common.DbDataReader reader)
        {
            try
            {
                // Assignments run in order, so if one throws, the properties above it already hold
                // the row's values and those below keep their earlier values; for example, a NULL
                // SourceListType leaves the nine string properties before it filled and the rest
                // empty.
                this.SourceWebId = reader.GetString(reader.GetOrdinal("SourceWebId"));
                this.SourceWebUrl = reader.GetString(reader.GetOrdinal("SourceWebUrl"));
                this.SourceWebTitle = reader.GetString(reader.GetOrdinal("SourceWebTitle"));
                this.TargetWebId = reader.GetString(reader.GetOrdinal("TargetWebId"));
                this.TargetWebTitle = reader.GetString(reader.GetOrdinal("TargetWebTitle"));
                this.TargetWebUrl = reader.GetString(reader.GetOrdinal("TargetWebUrl"));
                this.SourceListId = reader.GetString(reader.GetOrdinal("SourceListId"));
                this.SourceListUrl = reader.GetString(reader.GetOrdinal("SourceListUrl"));
                this.SourceListTitle = reader.GetString(reader.GetOrdinal("SourceListTitle"));
                this.SourceListType = reader.GetInt32(reader.GetOrdinal("SourceListType"));
                this.TargetListId = reader.GetString(reader.GetOrdinal("TargetListId"));
                this.TargetListUrl = reader.GetString(reader.GetOrdinal("TargetListUrl"));
                this.TargetListTitle = reader.GetString(reader.GetOrdinal("TargetListTitle"));
                this.SourceListItemId = reader.GetString(reader.GetOrdinal("SourceListItemId"));
                this.SourceListItemUrl = reader.GetString(reader.GetOrdinal("SourceListItemUrl"));
                this.SourceListItemName = reader.GetString(reader.GetOrdinal("SourceListItemName"));
                this.TargetListItemId = reader.GetString(reader.GetOrdinal("TargetListItemId"));
                this.TargetListItemUrl = reader.GetString(reader.GetOrdinal("TargetListItemUrl"));
                this.TargetListItemName = reader.GetString(reader.GetOrdinal("TargetListItemName"));
                this.SourceListItemRelativeUrl = reader.GetString(reader.GetOrdinal("SourceListItemRelativeUrl"));
                this.TargetListItemRelativeUrl = reader.GetString(reader.GetOrdinal("TargetListItemRelativeUrl"));
            }
            catch (Exception ex)
            {
                // The failure is logged under a fresh Guid with Azurehelper constants and the
                // message only; the method then returns normally, so the caller cannot tell a
                // partial read from a full one.
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Azurehelper.WEBPARTITEMLEVELPERMMISSION, Azurehelper.EXCEPTION, ex.Message);
            }
        }
    }
}
