/*
 * Carries one user alert as read from a database row: the source and target web, list and item it
 * applies to, the alert's title, template, type, delivery, event and frequency settings, and the
 * source and target users. The constructor gives every property a default, then ReadEntity
 * overwrites them column by column from the reader's current row. Text columns go through
 * GetStringOrEmpty while integer columns use GetInt32 directly, and any exception during the read
 * is logged and not rethrown.
 */
using System;
using System.Data.Common;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;

namespace Pelvera.DocKIT.Core.Azure
{
    /// <summary>
    /// Unlike the file web part record, it has no TargetListItemId, and ReadEntity does not read
    /// such a column.
    /// </summary>
    public class UserAlertInformation : ISQLiteEntityReadable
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

        public int SourceListType { get; set; }

        public string TargetListId { get; set; }

        public string TargetListUrl { get; set; }

        public string TargetListTitle { get; set; }

        public string SourceListItemId { get; set; }

        public string SourceListItemUrl { get; set; }

        public string SourceListItemName { get; set; }

        public string TargetListItemUrl { get; set; }

        public string TargetListItemName { get; set; }

        public string SourceAlertTitle { get; set; }

        public string SourceAlertTemplateName { get; set; }

        public int SourceAlertType { get; set; }

        /// <summary>
        /// The one integer property that does not default to zero; the constructor sets it to 1.
        /// </summary>
        public int SourceAlertDeliveryChannels { get; set; }

        public int SourceEventType { get; set; }

        public int SourceAlertFrequency { get; set; }

        public string SourceUser { get; set; }

        public int SourceUserId { get; set; }

        public string TargetUser { get; set; }

        public int TargetUserId { get; set; }

        /// <summary>
        /// AlwaysNotify and AlertTime are kept as strings, so their column values are taken as text
        /// with no parsing into a flag or time.
        /// </summary>
        public string AlwaysNotify { get; set; }

        public string AlertTime { get; set; }

        /// <summary>
        /// These defaults remain on any property ReadEntity does not reach; for example, if the
        /// SourceAlertType read throws, SourceAlertDeliveryChannels stays 1 and every later string
        /// stays empty.
        /// </summary>
        public UserAlertInformation()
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
            this.TargetListItemUrl = string.Empty;
            this.TargetListItemName = string.Empty;
            this.SourceAlertTitle = string.Empty;
            this.SourceAlertTemplateName = string.Empty;
            this.SourceAlertType = 0;
            this.SourceAlertDeliveryChannels = 1;
            this.SourceEventType = 0;
            this.SourceAlertFrequency = 0;
            this.SourceUser = string.Empty;
            this.SourceUserId = 0;
            this.TargetUser = string.Empty;
            this.TargetUserId = 0;
            this.AlwaysNotify = string.Empty;
            this.AlertTime = string.Empty;
        }

        /// <summary>
        /// Reads the reader's current row without advancing it, so Read must already have returned
        /// true. Columns are found by name, so their order in the result does not matter, but each
        /// name must exist or GetOrdinal throws.
        /// </summary>
        public void ReadEntity(DbDataReader reader)
        {
            try
            {
                this.SourceWebId = reader.GetStringOrEmpty(reader.GetOrdinal("SourceWebId"));
                this.SourceWebUrl = reader.GetStringOrEmpty(reader.GetOrdinal("SourceWebUrl"));
                this.SourceWebTitle = reader.GetStringOrEmpty(reader.GetOrdinal("SourceWebTitle"));
                this.TargetWebId = reader.GetStringOrEmpty(reader.GetOrdinal("TargetWebId"));
                this.TargetWebTitle = reader.GetStringOrEmpty(reader.GetOrdinal("TargetWebTitle"));
                this.TargetWebUrl = reader.GetStringOrEmpty(reader.GetOrdinal("TargetWebUrl"));
                this.SourceListId = reader.GetStringOrEmpty(reader.GetOrdinal("SourceListId"));
                this.SourceListUrl = reader.GetStringOrEmpty(reader.GetOrdinal("SourceListUrl"));
                this.SourceListTitle = reader.GetStringOrEmpty(reader.GetOrdinal("SourceListTitle"));
                // Integer columns use GetInt32 with no null handling, so a NULL here throws and
                // ends the read at this property.
                this.SourceListType = reader.GetInt32(reader.GetOrdinal("SourceListType"));
                this.TargetListId = reader.GetStringOrEmpty(reader.GetOrdinal("TargetListId"));
                this.TargetListUrl = reader.GetStringOrEmpty(reader.GetOrdinal("TargetListUrl"));
                this.TargetListTitle = reader.GetStringOrEmpty(reader.GetOrdinal("TargetListTitle"));
                this.SourceListItemId = reader.GetStringOrEmpty(reader.GetOrdinal("SourceListItemId"));
                this.SourceListItemUrl = reader.GetStringOrEmpty(reader.GetOrdinal("SourceListItemUrl"));
                this.SourceListItemName = reader.GetStringOrEmpty(reader.GetOrdinal("SourceListItemName"));
                this.TargetListItemUrl = reader.GetStringOrEmpty(reader.GetOrdinal("TargetListItemUrl"));
                this.TargetListItemName = reader.GetStringOrEmpty(reader.GetOrdinal("TargetListItemName"));
                this.SourceAlertTitle = reader.GetStringOrEmpty(reader.GetOrdinal("SourceAlertTitle"));
                this.SourceAlertTemplateName = reader.GetStringOrEmpty(reader.GetOrdinal("SourceAlertTemplateName"));
                this.SourceAlertType = reader.GetInt32(reader.GetOrdinal("SourceAlertType"));
                this.SourceAlertDeliveryChannels = reader.GetInt32(reader.GetOrdinal("SourceAlertDeliveryChannels"));
                this.SourceEventType = reader.GetInt32(reader.GetOrdinal("SourceEventType"));
                this.SourceAlertFrequency = reader.GetInt32(reader.GetOrdinal("SourceAlertFrequency"));
                this.SourceUser = reader.GetStringOrEmpty(reader.GetOrdinal("SourceUser"));
                // User ids are read as 32-bit integers; a column value that GetInt32 cannot return
                // throws and stops the read here.
                this.SourceUserId = reader.GetInt32(reader.GetOrdinal("SourceUserId"));
                this.TargetUser = reader.GetStringOrEmpty(reader.GetOrdinal("TargetUser"));
                this.TargetUserId = reader.GetInt32(reader.GetOrdinal("TargetUserId"));
                this.AlwaysNotify = reader.GetStringOrEmpty(reader.GetOrdinal("AlwaysNotify"));
                this.AlertTime = reader.GetStringOrEmpty(reader.GetOrdinal("AlertTime"));
            }
            catch (Exception ex)
            {
                // The error is logged under a fresh Guid with the message only, and the method
                // returns normally; properties assigned before the failure keep the row's values
                // while the rest keep their defaults.
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Azurehelper.TRANSFERSTATUSID, Azurehelper.EXCEPTION, ex.Message);
            }
        }
    }
}
