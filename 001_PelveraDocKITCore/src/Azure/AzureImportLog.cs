/*
 * Keeps a list of import log lines for one storage vector index and stores it as XML in a
 * subfolder for that index. SaveAsync and LoadAsync build the same path: the base path, then a
 * folder named by formatting the index with ata.idi(), then the fixed FileName. A log saved with
 * index N can therefore only be loaded back by passing the same N.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading.Tasks;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Azure
{
    [Serializable]
    public class AzureImportLog
    {
        /// <summary>
        /// Used only to name the subfolder on save. XmlSerializer writes only public members, so
        /// this private field is not stored, and an instance returned by LoadAsync holds 0 here.
        /// </summary>
        private int storageVectorIndex;
        private static string FileName = Pelvera.DocKIT.UX.View.ata.lys();

        [XmlArray("ImportLogs")]
        [XmlArrayItem("AzureLog")]
        public List<string> AzureLogs = new List<string>();

        /// <summary>
        /// XmlSerializer needs a parameterless constructor to build instances when reading.
        /// </summary>
        public AzureImportLog()
        {
        }

        public AzureImportLog(int index)
        {
            storageVectorIndex = index;
        }
        public Task SaveAsync(string path)
        {
            var p = Path.Combine(path, string.Format(Pelvera.DocKIT.UX.View.ata.idi(), (object)storageVectorIndex));
            var n = Path.Combine(p, FileName);

            // The per-index folder is created first so the file n has a directory to be written
            // into.
            if (!Directory.Exists(p))
            {
                Directory.CreateDirectory(p);
            }

            return XmlSerializationManager<AzureImportLog>.SerializeAsync(this, n);
        }
        public static Task<AzureImportLog> LoadAsync(string path, int index)
        {
            var importLogFilePath = Path.Combine(Path.Combine(path, string.Format(Pelvera.DocKIT.UX.View.ata.idi(), (object)index)), FileName);
            // When the file is absent, the path is logged and a completed task holding null is
            // returned instead of an exception, so callers must check the result for null.
            if (File.Exists(importLogFilePath))
            {
                return XmlSerializationManager<AzureImportLog>.DeserializeAsync(importLogFilePath);
            }
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.ata.lyt(), Pelvera.DocKIT.UX.View.ata.ixu(), Pelvera.DocKIT.UX.View.ata.lyq(), path, index.ToString(), importLogFilePath);
            return Task.FromResult<AzureImportLog>(null);
        }

    }
}
