using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace Pelvera.DocKIT.Core.Utilities
{
    /// <summary>
    /// Reads a comma-separated text file: the first line names the columns, each later line is one record. Quoted values may hold the
    /// delimiter, doubled quotes and line breaks.
    /// </summary>
    public sealed class DelimitedTextFileParser : IDisposable
    {
        private readonly string _path;
        private StreamReader _reader;
        private const char _delimiter = ',';

        public DelimitedTextFileParser(string path)
        {
            _path = path;
            State = ParserState.Initialized;
            Columns = new List<string>();
        }

        public ParserState State { get; private set; }

        public List<string> Columns { get; }

        /// <summary>Opens the file and reads its header; false when it has none or fails.</summary>
        public bool Open()
        {
            try
            {
                _reader = new StreamReader(_path, Encoding.UTF8, true);
                string header = _reader.ReadLine();
                if (header == null)
                {
                    State = ParserState.EndOfFile;
                    return false;
                }
                Columns.Clear();
                Columns.AddRange(Split(header));
                State = ParserState.Open;
                return true;
            }
            catch
            {
                State = ParserState.Faulted;
                return false;
            }
        }

        /// <summary>
        /// Reads the next record and hands each column's value to onValue (which may be null).
        /// False at the end of the file, for a blank line, or for a line whose value count
        /// differs from the header's.
        /// </summary>
        public bool ReadAndParseLine(Action<string, string> onValue)
        {
            if (State != ParserState.Open)
                return false;
            try
            {
                string line = _reader.ReadLine();
                if (line == null)
                {
                    State = ParserState.EndOfFile;
                    return false;
                }
                // A quoted value may run over several lines.
                while (CountQuotes(line) % 2 == 1)
                {
                    string next = _reader.ReadLine();
                    if (next == null)
                        break;
                    line += Environment.NewLine + next;
                }
                if (line.Trim().Length == 0)
                    return false;
                List<string> values = Split(line);
                if (values.Count != Columns.Count)
                    return false;
                if (onValue != null)
                {
                    for (int index = 0; index < values.Count; index++)
                        onValue(Columns[index], values[index]);
                }
                return true;
            }
            catch
            {
                State = ParserState.Faulted;
                return false;
            }
        }

        private static int CountQuotes(string line)
        {
            int count = 0;
            foreach (char c in line)
                if (c == '"') count++;
            return count;
        }

        private List<string> Split(string line)
        {
            var values = new List<string>();
            var value = new StringBuilder();
            bool quoted = false;
            for (int index = 0; index < line.Length; index++)
            {
                char c = line[index];
                if (quoted)
                {
                    if (c == '"')
                    {
                        if (index + 1 < line.Length && line[index + 1] == '"') { value.Append('"'); index++; }
                        else quoted = false;
                    }
                    else value.Append(c);
                }
                else if (c == '"') quoted = true;
                else if (c == _delimiter) { values.Add(value.ToString()); value.Clear(); }
                else value.Append(c);
            }
            values.Add(value.ToString());
            return values;
        }

        public void Dispose()
        {
            if (_reader != null)
            {
                _reader.Dispose();
                _reader = null;
            }
        }
    }
}
