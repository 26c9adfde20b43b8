using System;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// The web a list belongs to, as far as the export needs it: the time zone its dates are
    /// shown in.
    /// </summary>
    public sealed class SPWebCache
    {
        private readonly SPClaimsContext _context;
        private readonly string _webUrl;
        private Task<string> _description;

        internal SPWebCache(SPClaimsContext context, string webUrl)
        {
            _context = context;
            _webUrl = webUrl.TrimEnd('/');
        }

        /// <summary>
        /// The web's regional time zone description, for example "(UTC+01:00) Amsterdam, Berlin".
        /// </summary>
        public Task<string> WebTimeZoneDescription
        {
            get { return _description ?? (_description = ReadDescriptionAsync()); }
        }

        /// <summary>
        /// The machine's time zone whose display name is the web's description; null when none
        /// matches.
        /// </summary>
        public Task<TimeZoneInfo> TimeZone
        {
            get { return FindTimeZoneAsync(); }
        }

        private async Task<string> ReadDescriptionAsync()
        {
            var document = await _context.GetDocumentAsyncWithRetry(_webUrl + "/_api/web/RegionalSettings/TimeZone");
            return SPListCache.Value(SPListCache.Properties(document), "d:Description");
        }

        private async Task<TimeZoneInfo> FindTimeZoneAsync()
        {
            string description = await WebTimeZoneDescription;
            string normalized = description.Replace("(GMT)", "(UTC)");
            return TimeZoneInfo.GetSystemTimeZones().FirstOrDefault(
                zone => zone.DisplayName.Equals(normalized, StringComparison.InvariantCultureIgnoreCase)
                     || zone.DisplayName.Equals(description, StringComparison.InvariantCultureIgnoreCase));
        }
    }
}
