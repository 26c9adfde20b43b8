/*
 * Formats cells for CsvFileWriter. Both static append methods trim the value, wrap it in double
 * quotes with any inner quotes doubled, add a trailing comma and write the result to the given
 * writer. On failure they log instead of throwing. The instance method maps a zero-based column
 * index to a spreadsheet-style letter name.
 */
using System.Collections.Generic;
using System.IO;
using System;

namespace ListMetadataCollator
{
    internal class CsvMetadataExtractor
    {
        #region Private Variables

        internal uint startIndex = 3;
        internal List<string> _fields;
        internal string _fileName = "";
        private string _filename = string.Empty;
        private const long rowsPerIndex = 1048576;

        #endregion

        #region Constructors
        
        public CsvMetadataExtractor()
        {
        }

        #endregion

        #region Internal Methods

        /// <summary>
        /// A null value throws at Trim; the exception is logged and no cell is written.
        /// </summary>
        internal static void AppendTextCell(string cellStringValue, StreamWriter writer)
        {
            try
            {
                writer.Write(cellStringValue.Trim().DoubleQuoted() + ",");
                
            }
            catch (Exception exception)
            {
               Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), Strings.Message, cellStringValue, exception.Message);
            }

        }

        /// <summary>
        /// Writes exactly as AppendTextCell does, so numbers are quoted too, e.g. 1.5 is written as
        /// "1.5",.
        /// </summary>
        internal static void AppendNumericCell(string cellStringValue, StreamWriter writer)
        {
            try
            {
                writer.Write(cellStringValue.Trim().DoubleQuoted() + ",");

            }
            catch (Exception exception)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), Strings.Message1, Strings.AppendNumericCell, exception.Message);
            }
        }

        /// <summary>
        /// For a zero-based index, 0 gives A and 25 gives Z. At 26 the first letter is 'A'+26/26-1
        /// = A and the second is 'A'+0, giving AA; 27 gives AB.
        /// </summary>
        internal string GetExcelColumnName(int columnIndex)
        {
            string ColumnName="";
            try
            {
                if (columnIndex < 26)
                {
                    char Charvalue = (char)('A' + columnIndex);
                    return (Charvalue.ToString());

                }
                else
                {
                    char Initial = (char)('A' + columnIndex / 26 - 1);
                    char Final = (char)('A' + columnIndex % 26);
                    ColumnName = string.Format("{0}{1}", Initial, Final);
                }
            }
            catch(Exception exception)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), Strings.Message1, Strings.GetExcelColName, exception.Message);
                
            }
            return ColumnName;
        }
        #endregion
    }
}
