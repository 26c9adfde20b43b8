using System.Collections.Generic;

namespace Pelvera.DMS.Controls
{
    /// <summary>The application name shown in message boxes, and the defaults of the mapping settings.</summary>
    public static class Global
    {
        public static string APPLICATIONNAME => Pelvera.Windows.Application.Usage.Product.ShortName;

        public static class StringConstants
        {
            static readonly Dictionary<string, string> Values = new Dictionary<string, string>
            {
                { "SetDefaultName", "Default" }
            };

            public static string GetString(string name) => Values.TryGetValue(name, out var value) ? value : string.Empty;
        }
    }
}
