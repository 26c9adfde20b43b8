/*
 * Resolves SharePoint site data for a URL by fetching an object-model XML reply and wrapping it,
 * with this client, in an SPWebCache, and reads site information from a URL's response headers.
 * The one-argument GetWebCacheAsync walks up parent URLs until a reply carries a server-relative
 * URL. The entity overload asks once and gives null on any failed or non-XML reply.
 */
using System;
using System.Net;
using System.Net.Http;
using System.Threading.Tasks;
using System.Xml.XPath;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Utilities.SoapServiceHandlers;

namespace Pelvera.DocKIT.Core.SharePoint
{
	public partial class SPOnlineClaimsContext : HttpClient, ISoapWebRequestConfigurator
	{
		/// <summary>
		/// Returns the last cache parsed, which can still have an empty server-relative URL when no
		/// parent is left, or null if no XML reply arrived before parents ran out.
		/// </summary>
		public async Task<SPWebCache> GetWebCacheAsync(string url)
		{
			var rootUrl = GetRootUrl(url);
			SPWebCache result = null;
			string serverRelativeUrl = null;
			do
			{
				// Each pass asks the current URL for site data; a failed or non-XML reply, or one
				// with an empty server-relative URL, moves rootUrl to its parent, so the loop climbs
				// until a site answers with a non-empty server-relative URL.
				var requestSiteDataUrl = string.Format(UXConstants.GetSPObjectModelPath(), rootUrl);
				using (var response = await GetAsync(requestSiteDataUrl))
				{
					if (response.IsSuccessStatusCode && IsXmlResponse(response.Content))
					{
						using (var stream = await response.Content.ReadAsStreamAsync())
						{
							// Each XML pass overwrites result, so an earlier cache is replaced by
							// the parent's.
							result = new SPWebCache(this, new Uri(rootUrl), new XPathDocument(stream));
							serverRelativeUrl = result.ServerRelativeUrl;
							if (string.IsNullOrEmpty(serverRelativeUrl) && !TryFindParentWebUrl(rootUrl, out rootUrl))
							{
								return result;
							}
						}
					}
					else if (!TryFindParentWebUrl(rootUrl, out rootUrl))
					{
						return result;
					}
				}
			} while (string.IsNullOrEmpty(serverRelativeUrl));

            // Reached only once a reply gave a non-empty server-relative URL.
            return result;
		}

		public async Task<SPWebCache> GetWebCacheAsync(string url, string webEntityName)
		{
			var rootUrl = GetRootUrl(url);
			var requestSiteDataUrl = string.Format(UXConstants.GetSPObjectModelPathForWebEntity(), rootUrl, webEntityName);
			using (var response = await this.GetAsync(requestSiteDataUrl))
			{
				if (response.IsSuccessStatusCode && IsXmlResponse(response.Content))
				{
					using (var stream = await response.Content.ReadAsStreamAsync())
					{
						var result = new SPWebCache(this, new Uri(rootUrl), new XPathDocument(stream));
						var abc = result.ServerRelativeUrl;
                        return result;
					}
				}
			}
            // Reached on a non-success status or non-XML content; there is no parent fallback
            // here.
            return null;
        }

		public async Task<SiteInformation> GetSiteInformationAsync(string url)
		{
			try
			{
				// A separate client keeps the added header out of this context's default request
				// headers.
				using (var client = new HttpClient())
				{
					client.DefaultRequestHeaders.Add("X-vti-openapplicationglobalcookies", "True");
					using (var response = await client.GetAsync(url))
					{
						// A 403 turns forms-auth headers off, 401 and 200 keep the defaults, and
						// any other status falls through to null.
						if (response.StatusCode == HttpStatusCode.Forbidden)
						{
							return new SiteInformation(response.Headers) { IncludeFormsAuthHeaders = false };
						}
						if (response.StatusCode == HttpStatusCode.Unauthorized ||
							response.StatusCode == HttpStatusCode.OK)
						{
							return new SiteInformation(response.Headers);
						}
					}
				}
			}
			catch (Exception ex)
			{
				// Any exception is logged with the URL and message, then null is returned.
				LogService.ActiveLogWriter.WriteLine(Guid.Empty, LogConstants.Default, LogConstants.GetSiteInformationError, url, ex.Message);
			}
			return null;
		}
	}
}
