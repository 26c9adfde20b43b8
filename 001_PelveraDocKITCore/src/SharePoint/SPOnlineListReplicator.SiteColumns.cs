using System;
using System.IO;
using System.Net.Http;
using System.Threading.Tasks;
using System.Web;
using System.Xml.Linq;
using System.Xml.XPath;
using Newtonsoft.Json;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineListReplicator
    {
        /// <summary>
        /// Replicate the Site Column using the SchemaXml
        /// </summary>
        internal async Task<ReplicationResult> ReplicateSiteFieldsUsingSchema(ISPFieldInfo sourceField, string targetPath, string targetListID)
        {
            ReplicationResult result = new ReplicationResult();

            try
            {
                XElement schemaXml = XElement.Parse(sourceField.SchemaXml);

                HttpResponseMessage response;
                
                // Options = 8 is sent with the field's schema XML to the AddFieldAsXml endpoint;
                // the schema is HTML-decoded first so encoded entities in the serialized XML reach
                // the service as literal characters.
                response = await RestApiHelper.CreateContentRequestAsync(JsonConvert.SerializeObject(new
                {
                    parameters = new
                    {
                        __metadata = new { type = "SP.XmlSchemaFieldCreationInformation" },
                        Options = 8,
                        SchemaXml = HttpUtility.HtmlDecode(schemaXml.ToString())
                    }
                }), string.Format(Resources.FieldAddFieldFromXmlUrlTemplate, targetPath));

                using (response)
                {
                    if (response.IsSuccessStatusCode)
                    {
                        // The form digest returned with a successful response is cached so later
                        // write requests in the same context can reuse it.
                        _storageClient.TargetContext.CacheFormDigestIfAvailable(response);

                        result.Result = true;
                        result.StatusMessage = ReplicationState.Complete;
                        using (Stream stream = await response.Content.ReadAsStreamAsync())
                        {
                            XPathDocument doc = new XPathDocument(stream);
                            var content = new SiteFieldNode(doc.CreateNavigator().SelectSingleNode(Resources.D, SPOnlineClaimsContext.DefaultNamespaces));
                            result.Content = content;
                            // Each created field node is added to _siteFields, which later lookups search
                            // by cached source id or by internal name.
                            _siteFields.Add(content);
                        }
                    }
                    else
                    {
                        result.Result = false;
                        result.StatusMessage = ReplicationState.Failed;
                    }
                }                
            }
            catch (Exception ex)
            {
                // On an exception Result keeps its default and StatusMessage is not set, so
                // callers see only Remarks and the logged error.
                result.Remarks = ex.Message;
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.FailedOperation, Resources.SkippingAddFieldFromXMLSchemaException,
                new string[] { sourceField.InternalName, sourceField.DisplayName, ex.Message });
            }

            return result;
        }
    }
}
