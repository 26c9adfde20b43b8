/*
 * Models the JSON messages a migration job reports and turns each raw message into the matching
 * event class. There are two routes. GetEventType finds marker substrings from ata in the raw
 * text, and DeserializeObject then picks the class. MigrationJobEventConverter, used as a Json.NET
 * converter, instead compares one named property against exact event names. The two routes map
 * differently: the text route gives warnings, log file creation and encrypted messages their own
 * handling, while the converter only ever builds queued, start, error and progress instances.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;

namespace Pelvera.DocKIT.Core.Azure
{
    public class MigrationJobEvent
    {
        public string Event { get; set; }
        public string JobId { get; set; }
        public string Time { get; set; }
        public string TotalRetryCount { get; set; }
        public string CorrelationId { get; set; }
        /// <summary>
        /// Markers are tested in a fixed order and the first hit wins, so a message containing
        /// several markers takes the earliest branch. For example, text holding both the lze() and
        /// lzh() markers is classified JobWarning, not JobEnd. IndexOf(string) uses a
        /// culture-sensitive comparison.
        /// </summary>
        public static MigrationJobEventType GetEventType(string message)
        {
            if (message.IndexOf(Pelvera.DocKIT.UX.View.ata.lzb()) >= 0)
                return MigrationJobEventType.JobQueued;
            else if (message.IndexOf(Pelvera.DocKIT.UX.View.ata.lzc()) >= 0)
                return MigrationJobEventType.JobLogFileCreate;
            else if (message.IndexOf(Pelvera.DocKIT.UX.View.ata.lzd()) >= 0)
                return MigrationJobEventType.JobStart;
            else if (message.IndexOf(Pelvera.DocKIT.UX.View.ata.lze()) >= 0)
                return MigrationJobEventType.JobWarning;
            else if (message.IndexOf(Pelvera.DocKIT.UX.View.ata.lzf()) >= 0)
                return MigrationJobEventType.JobError;
            else if (message.IndexOf(Pelvera.DocKIT.UX.View.ata.lzg()) >= 0)
                return MigrationJobEventType.JobError;
            else if (message.IndexOf(Pelvera.DocKIT.UX.View.ata.lzh()) >= 0)
                return MigrationJobEventType.JobEnd;
            else if(message.IndexOf(Pelvera.DocKIT.UX.View.ata.lzi()) >= 0)
                return MigrationJobEventType.Encrypted;
            // Text matching no marker is treated as a progress message.
            return MigrationJobEventType.JobProgress;
        }

        public static MigrationJobEvent DeserializeObject(string message)
        {
            return DeserializeObject(GetEventType(message), message);
        }
        public static MigrationJobEvent DeserializeObject(MigrationJobEventType eventType, string message)
        {
            switch (eventType)
            {
                case MigrationJobEventType.JobQueued:
                    return JsonConvert.DeserializeObject<MigrationJobQueuedEvent>(message);
                case MigrationJobEventType.JobLogFileCreate:
                    return JsonConvert.DeserializeObject<MigrationJobLogFileCreateEvent>(message);
                case MigrationJobEventType.JobStart:
                    return JsonConvert.DeserializeObject<MigrationJobStartEvent>(message);
                case MigrationJobEventType.JobProgress:
                    return JsonConvert.DeserializeObject<MigrationJobProgressEvent>(message);
                case MigrationJobEventType.JobWarning:
                    // Warnings are read into the error shape, so only the event type tells a
                    // warning apart from an error.
                    return JsonConvert.DeserializeObject<MigrationJobErrorEvent>(message);
                case MigrationJobEventType.JobError:
                    return JsonConvert.DeserializeObject<MigrationJobErrorEvent>(message);
                case MigrationJobEventType.JobEnd:
                    // A job end message reuses the progress fields for its final counts.
                    return JsonConvert.DeserializeObject<MigrationJobProgressEvent>(message);
                case MigrationJobEventType.Encrypted:
                    return JsonConvert.DeserializeObject<EncryptionMigrationQueueMessage>(message);
                // GetEventType never returns a value that reaches this branch; only a direct call
                // with some other enum value does.
                default:
                    return JsonConvert.DeserializeObject<MigrationJobEvent>(message);
            }
        }

        /// <summary>
        /// MigrationJobProgressEvent holds ObjectsStatsByType as a string; this method parses JSON
        /// text of that shape into the typed ObjectsStatsByType.
        /// </summary>
        public static ObjectsStatsByType DeserializeObjectStatusMessage(string message)
        {
            return JsonConvert.DeserializeObject<ObjectsStatsByType>(message);
        }
    }
    public class MigrationJobQueuedEvent : MigrationJobEvent
    {
        public string SiteId { get; set; }
        public string DBId { get; set; }
    }
    public class MigrationJobLogFileCreateEvent : MigrationJobEvent
    {
        public string FileName { get; set; }
    }
    /// <summary>
    /// Inherits SiteId and DBId from the queued event and adds the web, farm, server and
    /// subscription ids.
    /// </summary>
    public class MigrationJobStartEvent : MigrationJobQueuedEvent
    {
        public string WebId { get; set; }
        public string FarmId { get; set; }
        public string ServerId { get; set; }

        public string SubscriptionId { get; set; }
    }
    public class MigrationJobProgressEvent : MigrationJobEvent
    {
        /// <summary>
        /// Nullable, so a count missing from the message stays null instead of reading as 0.
        /// </summary>
        public Nullable<long> FilesCreated { get; set; }
        public Nullable<long> BytesProcessed { get; set; }
        public Nullable<long> ObjectsProcessed { get; set; }
        public Nullable<long> TotalExpectedSPObjects { get; set; }
        public Nullable<long> TotalErrors { get; set; }

        public Nullable<long> TotalWarnings { get; set; }
        public string CreatedOrUpdatedFileStatsBySize { get; set; }
        public string ObjectsStatsByType { get; set; }
    }
    public class MigrationJobErrorEvent : MigrationJobEvent
    {
        public string ObjectType { get; set; }
        public string Url { get; set; }
        public string Id { get; set; }
        public string SourceListItemIntId { get; set; }
        public string TargetListItemIntId { get; set; }
        public string ErrorCode { get; set; }
        public string ErrorType { get; set; }
        public string Message { get; set; }

    }
    /// <summary>
    /// Built for messages that match the Encrypted marker; it adds Label, IV and Content to the
    /// common event fields.
    /// </summary>
    public class EncryptionMigrationQueueMessage:MigrationJobEvent
    {
        public string Label { get; set; }
        public string IV { get; set; }

        public string Content { get; set; }
    }
    public class MigrationJobEventConverter : JsonCreationConverter<MigrationJobEvent>
    {
        MigrationJobEventType GetEventTypeFromMessage(Newtonsoft.Json.Linq.JObject jObject)
        {
            // Uses exact, case-sensitive equality on one property, unlike the substring tests in
            // GetEventType.
            var eventName = jObject[Pelvera.DocKIT.UX.View.ata.lyu()].Value<string>();
            if (eventName == Pelvera.DocKIT.UX.View.ata.lyv()) return MigrationJobEventType.JobQueued;
            if (eventName == Pelvera.DocKIT.UX.View.ata.lyw()) return MigrationJobEventType.JobStart;
            // Three different event names map to JobError, so warnings are also built as error
            // events on this route.
            if (eventName == Pelvera.DocKIT.UX.View.ata.lyx()) return MigrationJobEventType.JobError;
            if (eventName == Pelvera.DocKIT.UX.View.ata.lyy()) return MigrationJobEventType.JobError;
            if (eventName == Pelvera.DocKIT.UX.View.ata.lyz()) return MigrationJobEventType.JobError;
            if (eventName == Pelvera.DocKIT.UX.View.ata.lza()) return MigrationJobEventType.JobEnd;
            return MigrationJobEventType.JobProgress;
        }
        /// <summary>
        /// Returns only an empty instance of the chosen subtype; JsonCreationConverter.ReadJson
        /// then fills in its fields.
        /// </summary>
        protected override MigrationJobEvent Create(Type objectType, Newtonsoft.Json.Linq.JObject jObject)
        {
            switch (GetEventTypeFromMessage(jObject))
            {
                case MigrationJobEventType.JobQueued:
                    return new MigrationJobQueuedEvent();
                case MigrationJobEventType.JobStart:
                    return new MigrationJobStartEvent();
                case MigrationJobEventType.JobProgress:
                    return new MigrationJobProgressEvent();
                case MigrationJobEventType.JobError:
                    return new MigrationJobErrorEvent();
                // End events and any unrecognised names both become progress events.
                case MigrationJobEventType.JobEnd:
                    return new MigrationJobProgressEvent();
                default:
                    return new MigrationJobProgressEvent();
            }
        }
    }

    /// <summary>
    /// Holds per-type statistics for users, groups, folders, libraries, lists, list items and
    /// files; a type missing from the JSON leaves its property null.
    /// </summary>
    public class ObjectsStatsByType
    {
        public ObjectsStatsByTypeStatusMessage SPUser { get; set; }
        public ObjectsStatsByTypeStatusMessage SPGroup { get; set; }
        public ObjectsStatsByTypeStatusMessage SPFolder { get; set; }
        public ObjectsStatsByTypeStatusMessage SPDocumentLibrary { get; set; }
        public ObjectsStatsByTypeStatusMessage SPList { get; set; }
        public ObjectsStatsByTypeStatusMessage SPListItem { get; set; }
        public ObjectsStatsByTypeStatusMessage SPFile { get; set; }
    }

    public class ObjectsStatsByTypeStatusMessage
    {
        /// <summary>
        /// Every figure is nullable, so values absent from the message stay null.
        /// </summary>
        public Nullable<long> Count { get; set; }
        public Nullable<long> TotalTime { get; set; }

        public Nullable<long> AccumulatedVersions { get; set; }

        public Nullable<long> ObjectsWithVersions { get; set; }
    }
}
