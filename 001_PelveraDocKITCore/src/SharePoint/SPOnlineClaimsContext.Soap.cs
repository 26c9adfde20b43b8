/*
 * Turns a failed HTTP response into an error message string for this SharePoint client context.
 * Null or successful responses yield an empty string. For a failed one, the body is read and
 * traced, then tried first as a JSON error object and, failing that, as XML queried with an XPath
 * expression against DefaultNamespaces. Any exception is logged and also yields an empty string.
 */
using Microsoft.SharePoint.Client;
using System;
using System.Net.Http;
using System.Threading.Tasks;
using System.Xml.XPath;
using System.IO;
using Newtonsoft.Json.Linq;
using Pelvera.DocKIT.Utilities.SoapServiceHandlers;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineClaimsContext : HttpClient, ISoapWebRequestConfigurator
    {
        private async Task<string> GetSoapResponse(HttpResponseMessage response)
        {
            string message = string.Empty;
            try
            {
                if (response == null) return string.Empty;
                if (!response.IsSuccessStatusCode)
                {
                    message = await response.Content.ReadAsStringAsync();
                    if (!string.IsNullOrWhiteSpace(message))
                    {
                        LogService.Trace(() =>
                        {
                            LogService.ActiveLogWriter.WriteLog(Guid.Empty, this.GetType().FullName, Pelvera.DocKIT.UX.View.ata.kvi(), Pelvera.DocKIT.UX.View.ata.kvj(), message);
                        });
                        // JSON parsing is tried only when the body starts and ends with the
                        // expected markers; any other body goes straight to the XML path.
                        if (message.StartsWith(Pelvera.DocKIT.UX.View.ata.hmd()) && message.EndsWith(Pelvera.DocKIT.UX.View.ata.hme()))
                        {
                            try
                            {
                                dynamic js = JObject.Parse(message);

                                // Every level is checked, so a JSON body lacking
                                // error.message.value falls through to the XML path instead of
                                // returning.
                                if (js != null && js.error != null && js.error.message != null && js.error.message.value != null)
                                {
                                    if (string.IsNullOrWhiteSpace(js.error.message.value.Value))
                                        return string.Empty;
                                    return js.error.message.value.Value;
                                }
                            }
                            catch (Newtonsoft.Json.JsonReaderException jse)
                            {
                                // Parse failures are logged, not rethrown, so the same body is
                                // still tried as XML below.
                                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.ata.kus(), Pelvera.DocKIT.UX.View.ata.kut(), Pelvera.DocKIT.UX.View.ata.kuu(), message, jse.Message);
                            }
                            catch (Exception ex)
                            {
                                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.ata.kus(), Pelvera.DocKIT.UX.View.ata.kut(), Pelvera.DocKIT.UX.View.ata.kuv(), message, ex.Message);
                            }
                        }
                        // A body that is not well-formed XML throws here and is caught by the
                        // outer handler.
                        var stringReader = new StringReader(message);
                        var xml = new XPathDocument(stringReader);
                        XPathNavigator errorNav = xml.CreateNavigator().SelectSingleNode(Pelvera.DocKIT.UX.View.ata.kuw(), DefaultNamespaces);
                        if (errorNav != null)
                            return errorNav.Value;
                    }
                }
            }
            catch (Exception ex)
            {
                // The body is logged with the exception text when one was read; the method still
                // returns an empty string.
                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.ata.kus(), Pelvera.DocKIT.UX.View.ata.kut(), string.IsNullOrWhiteSpace(message) ? string.Empty : message, ex.Message);
            }
            return string.Empty;
        }
    }
}
