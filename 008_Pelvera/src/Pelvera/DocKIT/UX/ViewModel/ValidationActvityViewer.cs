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
    /// then one line per problem. A column is read into the result's field of the same name.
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
        public async Task<List<ReportItems>> ReadLogs()
        {
            var items = new List<ReportItems>();
            string path = _settings.GetValidationLogFullPath(_validatorType, true);
            if (!File.Exists(path))
            {
                return items;
            }
            string text;
            using (StreamReader reader = File.OpenText(path))
            {
                text = await reader.ReadToEndAsync();
            }
            string[] lines = text.Split(new[] { "\r\n", "\n" }, StringSplitOptions.RemoveEmptyEntries);
            if (lines.Length == 0)
            {
                return items;
            }
            PropertyInfo[] columns = lines[0].Split(',')
                .Select(name => typeof(ReportItems).GetProperty(name.Trim(), BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase))
                .ToArray();
            foreach (string line in lines.Skip(1))
            {
                string[] values = line.Split(',');
                var item = new ReportItems();
                for (int i = 0; i < columns.Length && i < values.Length; i++)
                {
                    columns[i]?.SetValue(item, values[i].Trim());
                }
                items.Add(item);
            }
            return items;
        }
    }
}
