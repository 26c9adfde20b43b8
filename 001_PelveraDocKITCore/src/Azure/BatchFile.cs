using System;
using System.Collections.Generic;
using System.IO;
using System.Threading.Tasks;

using Pelvera.DocKIT.Core.Utilities;

namespace Pelvera.DocKIT.Core.Azure
{
    /// <summary>
    /// A project's batch file: comma-separated rows with the columns SourcePath, TargetPath and
    /// SourceItemType, read one entity at a time.
    /// </summary>
    public class BatchFile : IDisposable
    {
        public const string COLUMN_SOURCE_PATH = "SourcePath";
        public const string COLUMN_TARGET_PATH = "TargetPath";
        public const string COLUMN_SOURCE_ITEM_TYPE = "SourceItemType";

        private readonly string _path;
        private DelimitedTextFileParser _parser;

        public BatchFile(string path)
        {
            _path = path;
            ValidationMessage = string.Empty;
        }

        public int RecordCount { get; private set; }

        public string ValidationMessage { get; private set; }

        public CMPackageCloudImportEntity CurrentEntity { get; private set; }

        /// <summary>Checks the file and counts its entries; false when it cannot be read.</summary>
        public Task<bool> PrepareAsync()
        {
            return Task.Run(() =>
            {
                RecordCount = 0;
                if (!File.Exists(_path))
                {
                    ValidationMessage = string.Format("The batch file '{0}' does not exist.", _path);
                    return false;
                }
                using (var parser = new DelimitedTextFileParser(_path))
                {
                    if (!parser.Open() || !parser.Columns.Contains(COLUMN_SOURCE_PATH) || !parser.Columns.Contains(COLUMN_TARGET_PATH))
                    {
                        ValidationMessage = string.Format("The batch file '{0}' has no {1} and {2} columns.", _path, COLUMN_SOURCE_PATH, COLUMN_TARGET_PATH);
                        return false;
                    }
                    while (parser.State == ParserState.Open)
                    {
                        if (parser.ReadAndParseLine(null))
                            RecordCount++;
                    }
                    return parser.State == ParserState.EndOfFile;
                }
            });
        }

        public bool BeginReading()
        {
            EndReading();
            _parser = new DelimitedTextFileParser(_path);
            if (_parser.Open())
                return true;
            ValidationMessage = string.Format("The batch file '{0}' cannot be read.", _path);
            return false;
        }

        /// <summary>Moves to the next entity; false at the end of the file.</summary>
        public bool FetchNextEntity()
        {
            CurrentEntity = null;
            while (_parser != null && _parser.State == ParserState.Open)
            {
                var values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                if (_parser.ReadAndParseLine((column, value) => values[column.Trim()] = value.Trim()))
                {
                    string value;
                    CurrentEntity = new CMPackageCloudImportEntity
                    {
                        SourcePath = values.TryGetValue(COLUMN_SOURCE_PATH, out value) ? value : string.Empty,
                        TargetPath = values.TryGetValue(COLUMN_TARGET_PATH, out value) ? value : string.Empty,
                        SourceItemType = values.TryGetValue(COLUMN_SOURCE_ITEM_TYPE, out value) ? value : string.Empty
                    };
                    return true;
                }
            }
            return false;
        }

        public void EndReading()
        {
            if (_parser != null)
            {
                _parser.Dispose();
                _parser = null;
            }
        }

        public void Dispose()
        {
            EndReading();
        }
    }
}
