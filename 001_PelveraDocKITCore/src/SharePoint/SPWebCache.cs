/*
 * Holds the properties of one SharePoint web read from an XML response, and loads its role
 * definitions, time zone and web and list templates through further requests on the shared claims
 * context. The document-taking constructor fills the basic properties at once. The other
 * constructor leaves them at their defaults until MountAsync fetches and parses the web's data.
 * The five lazy values are built in both constructors and read only through their public task
 * properties. The time zone waits on the time zone description, and the web template request uses
 * WebLanguage, which only Process sets.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPWebCache
    {
        /// <summary>
        /// Each lazy value wraps one private loader method, and callers read it through its
        /// matching Task property; constructing the cache issues no requests for these values.
        /// </summary>
        private readonly AsyncLazy<List<SPRoleCache>> roleDefCache;
        private readonly AsyncLazy<string> timeZoneDescription;
        private readonly AsyncLazy<TimeZoneInfo> timeZone;
        private readonly AsyncLazy<List<WebTemplateInfo>> webTemplates;
        private readonly AsyncLazy<List<ListTemplateInfo>> listTemplates;
        private readonly SPOnlineClaimsContext context;
        private readonly Uri url;

        /// <summary>
        /// Title, Url, ID and the other basic properties stay at their defaults (null strings,
        /// Guid.Empty) until MountAsync runs Process, so callers must await MountAsync before
        /// reading them.
        /// </summary>
        public SPWebCache(SPOnlineClaimsContext context, Uri url) {
            this.context = context;
            this.url = url;

            this.timeZoneDescription = new AsyncLazy<string>(async () => await GetWebLocalTimeZoneDescription(), LazyThreadSafetyMode.PublicationOnly);
            this.timeZone = new AsyncLazy<TimeZoneInfo>(async () => await GetWebTimeZoneAsync(), LazyThreadSafetyMode.PublicationOnly);
            this.roleDefCache = new AsyncLazy<List<SPRoleCache>>(async () => await GetRoleDefinitionsAsync(), LazyThreadSafetyMode.PublicationOnly);
            this.webTemplates = new AsyncLazy<List<WebTemplateInfo>>(async () => await GetWebTemplatesAsync(), LazyThreadSafetyMode.PublicationOnly);
            this.listTemplates = new AsyncLazy<List<ListTemplateInfo>>(async () => await GetListTemplatesAsync(), LazyThreadSafetyMode.PublicationOnly);
        }

        /// <summary>
        /// Process runs before the lazy values are built, so a malformed document throws out of the
        /// constructor and no instance is created.
        /// </summary>
        public SPWebCache(SPOnlineClaimsContext context, Uri url, XPathDocument document) {
            this.context = context;
            this.url = url;

            Process(document);

            this.timeZoneDescription = new AsyncLazy<string>(async () => await GetWebLocalTimeZoneDescription(), LazyThreadSafetyMode.PublicationOnly);
            this.timeZone = new AsyncLazy<TimeZoneInfo>(async () => await GetWebTimeZoneAsync(), LazyThreadSafetyMode.PublicationOnly);
            this.roleDefCache = new AsyncLazy<List<SPRoleCache>>(async () => await GetRoleDefinitionsAsync(), LazyThreadSafetyMode.PublicationOnly);
            this.webTemplates = new AsyncLazy<List<WebTemplateInfo>>(async () => await GetWebTemplatesAsync(), LazyThreadSafetyMode.PublicationOnly);
            this.listTemplates = new AsyncLazy<List<ListTemplateInfo>>(async () => await GetListTemplatesAsync(), LazyThreadSafetyMode.PublicationOnly);
        }

        /// <summary>
        /// The request path is the URL's absolute path with any trailing slash removed, so
        /// "/sites/team/" and "/sites/team" give the same query. Calling this again re-reads the
        /// basic properties but leaves the lazy values untouched.
        /// </summary>
        public async Task MountAsync() {
            string requestUrl = String.Format(Product.QueryOnlineSPWebCache, url.AbsolutePath.TrimEnd('/'));
            XPathDocument document = await context.GetDocumentAsync(requestUrl, true);
            Process(document);
        }

        /// <summary>
        /// Unlike the template loaders, this loader has no catch, so a failed request or a role
        /// node that cannot be parsed surfaces as an exception from the RoleDefinitions task.
        /// </summary>
        private async Task<List<SPRoleCache>> GetRoleDefinitionsAsync() {
            string requestUrl = String.Format(Product.QueryOnlineSPRoleCache, url.AbsolutePath.TrimEnd('/'));
            var roleDefinitions = await context.GetDocumentAsync(requestUrl, true);

            // Each node matched by the Roles path becomes one SPRoleCache in document order; no
            // match gives an empty list rather than null.
            var roleDefinitionsCache = roleDefinitions.CreateNavigator().Select(Product.WebCache.Roles, SPOnlineClaimsContext.DefaultNamespaces);
            var roles = new List<SPRoleCache>();
            foreach (var role in roleDefinitionsCache) {
                roles.Add(new SPRoleCache(role as XPathNavigator));
            }
            return roles;
        }

        /// <summary>
        /// The web language is the second format argument, so it is formatted as an empty string if
        /// Process has not run yet. The inner catch logs and skips one bad template and keeps the
        /// rest. The outer catch covers the request itself, so this task always completes with a
        /// list, possibly empty or partial.
        /// </summary>
        private async Task<List<WebTemplateInfo>> GetWebTemplatesAsync() {
            var templates = new List<WebTemplateInfo>();
            try {
                var requestUrl = string.Format(Product.QueryOnlineSPWebTemplate, url.AbsolutePath.TrimEnd('/'), this.WebLanguage);
                var templateExRequest = await context.GetDocumentAsync(requestUrl, true);
                var nvaigator2 = templateExRequest.CreateNavigator();
                foreach (var nav in nvaigator2.Select(Product.WebCache.Roles, SPOnlineClaimsContext.DefaultNamespaces)) {
                    try {
                        var navigator = nav as XPathNavigator;
                        templates.Add(new WebTemplateInfo(navigator));
                    }
                    catch (Exception ex) {

                        LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPWebCache", "Failed to add web template,{0}", ex.Message);

                    }

                }
            }
            catch (Exception ex) {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPWebCache", "Failed to get web templates,{0}", ex.Message);
            }

            return templates;
        }
        /// <summary>
        /// Same two-level error handling as the web templates: a bad entry is logged and skipped, a
        /// failed request is logged and yields whatever was collected. The request needs only the
        /// web path, not the language.
        /// </summary>
        private async Task<List<ListTemplateInfo>> GetListTemplatesAsync() {
            var templates = new List<ListTemplateInfo>();
            try {
                var requestUrl = string.Format(Product.QueryOnlineSPListTemplate, url.AbsolutePath.TrimEnd('/'));
                var templateExRequest = await context.GetDocumentAsync(requestUrl, true);
                var nvaigator2 = templateExRequest.CreateNavigator();
                foreach (var nav in nvaigator2.Select(Product.WebCache.Roles, SPOnlineClaimsContext.DefaultNamespaces)) {
                    try {
                        var navigator = nav as XPathNavigator;
                        templates.Add(new ListTemplateInfo(navigator));
                    }
                    catch (Exception ex) {

                        LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPWebCache", "Failed to list template,{0}", ex.Message);

                    }

                }
            }
            catch (Exception ex) {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPWebCache", "Failed to get list templates,{0}", ex.Message);
            }

            return templates;
        }

        /// <summary>
        /// Reads the seven basic properties from the single web information node. ID is parsed
        /// first with the Guid constructor, so text not in a GUID format throws FormatException
        /// before Url and the rest are assigned, and they keep their earlier values.
        /// </summary>
        private void Process(XPathDocument document) {
            var webInfo = document.CreateNavigator().SelectSingleNode(Product.WebInformation, SPOnlineClaimsContext.DefaultNamespaces);

            this.ID = new Guid(webInfo.SelectSingleNode(Product.WebInfoWebId, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability().GetNodeValueOrEmpty());
            this.Url = webInfo.SelectSingleNode(Product.Url, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability().GetNodeValueOrEmpty();
            this.ServerRelativeUrl = webInfo.SelectSingleNode(Product.WebServerRelativeUrl, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability().GetNodeValueOrEmpty();
            this.Title = webInfo.SelectSingleNode(Product.WebTitle, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability().GetNodeValueOrEmpty();
            this.UIVersion = webInfo.SelectSingleNode(Product.WebUIVersion, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability().GetNodeValueOrEmpty();
            this.WebTemplate = webInfo.SelectSingleNode(Product.WebTemplate, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability().GetNodeValueOrEmpty();
            this.WebLanguage = webInfo.SelectSingleNode(Product.WebLanguage, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability().GetNodeValueOrEmpty();
        }

        public sealed partial class SPRoleCache
        {
            public string Id;
            public string Title;
            public string Name;
            public string Description;
            public Int64 PermissionMask;
            public bool Hidden;
            public string Order;
            public string Type;

            /// <summary>
            /// Builds one role entry from its XML node. Hidden uses ValueAsBoolean, which accepts
            /// XML boolean text such as "true", "false", "1" or "0" and throws on other text.
            /// </summary>
            public SPRoleCache(XPathNavigator role) {
                this.Id = role.SelectSingleNode(Product.RoleDef.Id, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability().GetNodeValueOrEmpty();
                this.Hidden = role.SelectSingleNode(Product.RoleDef.Hidden, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability().ValueAsBoolean;
                this.Order = role.SelectSingleNode(Product.RoleDef.Order, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability().Value;
                this.Type = role.SelectSingleNode(Product.RoleDef.Type, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability().Value;
                this.Name = role.SelectSingleNode(Product.RoleDef.Description, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability().Value;

                // The mask arrives as two numbers, and unlike the other fields neither lookup goes
                // through EnsureAvailability.
                long high = role.SelectSingleNode(Product.RoleDef.PermissionMaskHigh, SPOnlineClaimsContext.DefaultNamespaces).ValueAsLong;
                long low = role.SelectSingleNode(Product.RoleDef.PermissionMaskLow, SPOnlineClaimsContext.DefaultNamespaces).ValueAsLong;
                // The high part fills the upper 32 bits and the low part the lower ones: high 1
                // and low 5 give 0x100000005, which is 4294967301.
                this.PermissionMask = high << 32 | low;

                // The built-in role types take their title and description from the localized
                // resources, so display text follows the application's culture. Any other type
                // keeps the text from the XML.
                switch (this.Type) {
                    case Product.RoleDefTypes.Administrator:
                        this.Title = Properties.Resources.RoleAdminstrator;
                        this.Description = Properties.Resources.RoleAdminstratorDesc;
                        break;
                    case Product.RoleDefTypes.Designer:
                        this.Title = Properties.Resources.RoleDesigner;
                        this.Description = Properties.Resources.RoleDesignerDesc;
                        break;
                    case Product.RoleDefTypes.Editor:
                        this.Title = Properties.Resources.RoleEditor;
                        this.Description = Properties.Resources.RoleEditorDesc;
                        break;
                    case Product.RoleDefTypes.Reader:
                        this.Title = Properties.Resources.RoleReader;
                        this.Description = Properties.Resources.RoleReaderDesc;
                        break;
                    case Product.RoleDefTypes.Contributor:
                        this.Title = Properties.Resources.RoleContributor;
                        this.Description = Properties.Resources.RoleContributorDesc;
                        break;
                    case Product.RoleDefTypes.Guest:
                        this.Title = Properties.Resources.RoleGuest;
                        this.Description = Properties.Resources.RoleGuestDesc;
                        break;
                    default:
                        this.Title = role.SelectSingleNode(Product.RoleDef.Description, SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                        this.Description = role.SelectSingleNode(Product.RoleDef.Title, SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                        break;
                }
            }
        }

        public string Title { get; private set; }
        public string UIVersion { get; private set; }
        public string Url { get; private set; }
        public string ServerRelativeUrl { get; private set; }
        public Guid ID { get; private set; }
        public string WebTemplate { get; private set; }
        public string WebLanguage { get; private set; }
        /// <summary>
        /// Reading this property returns the loader's task; awaiting it gives the list, or the
        /// exception from GetRoleDefinitionsAsync when the request fails.
        /// </summary>
        public Task<List<SPRoleCache>> RoleDefinitions {
            get {
                return this.roleDefCache.Value;
            }
        }
        public Task<string> WebTimeZoneDescription {
            get {
                return this.timeZoneDescription.Value;
            }
        }
        public SPOnlineClaimsContext Context {
            get {
                return this.context;
            }
        }

        /// <summary>
        /// Reads the time zone text from the web's properties under the Response node. Any failure
        /// is logged with the web's ID and the result is an empty string, so GetWebTimeZoneAsync
        /// never sees a faulted task here.
        /// </summary>
        private async Task<string> GetWebLocalTimeZoneDescription() {
            try {
                var requestUrl = String.Format(Product.QueryOnlineSPWebProperties, url.AbsolutePath.TrimEnd('/'));
                var result = await context.GetDocumentAsync(requestUrl, true);
                return (result.CreateNavigator().SelectSingleNode(Product.Response, SPOnlineClaimsContext.DefaultNamespaces).SelectSingleNode(Product.WebTimeZone, SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty());
            }
            catch (Exception ex) {

                LogService.ActiveLogWriter.WriteError(this.ID, "SPWebCache", "Failed to find web local description,{0}", ex.Message);
            }
            return (string.Empty);
        }
        /// <summary>
        /// Resolves the web's time zone text to a TimeZoneInfo from the host's system list. It
        /// first tries a direct case-insensitive display-name match. If that fails, it tries the
        /// configured mapping table. The result is null when nothing matches or an error occurs.
        /// </summary>
        private async Task<TimeZoneInfo> GetWebTimeZoneAsync() {
            TimeZoneInfo targetTimeZone = null;
            try {
                var webTimeZone = await this.WebTimeZoneDescription;

                // Swaps the "(GMT)" prefix for "(UTC)", so "(GMT) Dublin, Edinburgh, Lisbon,
                // London" is also tried as "(UTC) Dublin, Edinburgh, Lisbon, London". The original
                // text is still compared as well.
                var normalizedTimeZone = webTimeZone.Replace("(GMT)", "(UTC)");

                
                // The system list comes from the machine the code runs on, so the same web text
                // can match on one host and not on another.
                var systemTimeZoneList = TimeZoneInfo.GetSystemTimeZones();

                targetTimeZone = systemTimeZoneList.FirstOrDefault(
                        c => c.DisplayName.Equals(normalizedTimeZone, StringComparison.InvariantCultureIgnoreCase) ||
                             c.DisplayName.Equals(webTimeZone, StringComparison.InvariantCultureIgnoreCase)
                         ); 

                if (targetTimeZone == null) {

                    // The mapping lookup is keyed by the original web text, not the normalized
                    // one. Its result must then equal a system display name exactly, ignoring
                    // case, or the time zone stays null.
                    var systemTimeZone = Product.TimeZoneMappingSettings.GetSystemTimeZone(webTimeZone);

                    if (!String.IsNullOrWhiteSpace(systemTimeZone)) {
                        targetTimeZone = systemTimeZoneList.FirstOrDefault(
                            c => String.Equals(c.DisplayName, systemTimeZone, StringComparison.InvariantCultureIgnoreCase)
                        );
                    }
                }

            }
            catch (Exception ex) {

                // Errors are logged and swallowed, so callers cannot tell a failure apart from a
                // time zone with no match; both give null.
                LogService.ActiveLogWriter.WriteError(this.ID, "SPWebCache", "Failed to find collaboration site timezone,{0}", ex.Message);
            }

            return targetTimeZone;
        }

        /// <summary>
        /// Awaiting this can yield null, so callers must check before converting times with it.
        /// </summary>
        public Task<TimeZoneInfo> TimeZone {
            get {
                return this.timeZone.Value;
            }
        }
        /// <summary>
        /// The list may be empty or partial when the request or individual templates failed; the
        /// log holds the reasons.
        /// </summary>
        public Task<List<WebTemplateInfo>> WebTemplates {
            get {
                return this.webTemplates.Value;
            }
        }
        /// <summary>
        /// Same contract as WebTemplates: the task does not fault, and failures show only as
        /// missing entries and log lines.
        /// </summary>
        public Task<List<ListTemplateInfo>> ListTemplates {
            get {
                return this.listTemplates.Value;
            }
        }
    }
}
