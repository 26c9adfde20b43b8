using System;
using Pelvera.DocKIT.Utilities.XPlicaListManagement12;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.XPlica.Exporting.SOM
{
    /// <summary>
    /// Reads a site's system metadata through the companion list management service installed on
    /// the site, signed in with the request manager's credential.
    /// </summary>
    public class SPMetadataRemoteUpdater
    {
        private const string ServicePath = "/_vti_bin/XPlicaListManagement.asmx";

        private readonly string _serviceUrl;
        private readonly RequestManagement _requestManager;
        private bool? _canUpdate;

        public SPMetadataRemoteUpdater(string webUrl, string webName, RequestManagement requestManager, Guid webId)
        {
            _serviceUrl = webUrl.TrimEnd('/') + ServicePath;
            _requestManager = requestManager;
        }

        /// <summary>True once the site's companion service answers; a site without it gives false.</summary>
        public bool CanUpdateSystemMetadata
        {
            get
            {
                if (!_canUpdate.HasValue)
                {
                    try
                    {
                        using (SPMetadataUpdaterService service = CreateService())
                            _canUpdate = service.Verify();
                    }
                    catch (Exception)
                    {
                        _canUpdate = false;
                    }
                }
                return _canUpdate.Value;
            }
        }

        /// <summary>The alerts set on the site; an error the service reports is thrown.</summary>
        public AlertDetail[] GetAlerts()
        {
            string errorMessage = string.Empty;
            using (SPMetadataUpdaterService service = CreateService())
            {
                AlertDetail[] alerts = service.GetAlerts(ref errorMessage);
                if (!string.IsNullOrEmpty(errorMessage))
                    throw new InvalidOperationException(errorMessage);
                return alerts;
            }
        }

        private SPMetadataUpdaterService CreateService()
        {
            return new SPMetadataUpdaterService { Url = _serviceUrl, Credentials = _requestManager?.Credentials };
        }
    }
}
