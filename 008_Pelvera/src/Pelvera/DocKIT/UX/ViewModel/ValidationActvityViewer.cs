using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.Model;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The problems one check of a project's validation found, as the check's log in the
    /// project's validation folder lists them: a first line naming the columns, comma separated,
    /// then one line per problem; a value in double quotes may hold commas. A column is read
    /// into the result's field of the same name.
    /// </summary>
    public class ValidationActvityViewer
    {
        private readonly ValidatorType _validatorType;
        private readonly ProjectSettings _settings;

        public ValidationActvityViewer(ValidatorType validatorType, ProjectSettings settings)
        {
            _validatorType = validatorType;
            _settings = settings;
        }

        /// <summary>The check's results; none when it left no log.</summary>
        public Task<List<ReportItems>> ReadLogs()
        {
            var items = new List<ReportItems>();
            string path = _settings.GetValidationLogFullPath(_validatorType, true);
            if (!File.Exists(path))
            {
                return Task.FromResult(items);
            }
            using (var parser = new DelimitedTextFileParser(path))
            {
                parser.Open();
                while (parser.State == ParserState.Open)
                {
                    var item = new ReportItems();
                    if (parser.ReadAndParseLine((column, value) => typeof(ReportItems).GetProperty(column.Trim(), BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase)?.SetValue(item, value.Trim())))
                    {
                        items.Add(item);
                    }
                }
            }
            return Task.FromResult(items);
        }
    }
}
