/*
 * Defines plain result holders for replication and sub-site deletion steps, plus
 * SiteValidationResult, which pulls a column's validation formula and message, or its calculated
 * formula, out of a field's XML definition. The static helpers take an XElement, or parse a
 * field's SchemaXml into one first, and convert it into an XmlElement. They then look up the named
 * child element and read its text and attribute. Blank validation values come back as null, while
 * a missing calculated formula comes back as an empty string. Exceptions are logged and never
 * passed to the caller.
 */
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using System;
using System.Linq;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core.Logging;
using Newtonsoft.Json;
using System.Net.Http.Headers;
using Microsoft.SharePoint.Client.Publishing;
using System.Net.Http;
using Pelvera.DocKIT.Core.Utilities;
using System.Windows;
using System.Xml;
using System.Xml.Linq;
using Microsoft.SharePoint.Client.Utilities;
using Pelvera.DocKIT.Core.SharePoint;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>
    /// Content starts as a new object and Remarks as an empty string, so neither is null unless a
    /// caller sets it that way.
    /// </summary>
    public class ReplicationResult
    {
        public bool Result;
        public ReplicationState StatusMessage;
        public string Remarks = string.Empty;
        public object Content = new object();
    }

    /// <summary>
    /// Pairs the deletion outcome with the sub-site it refers to; SiteInfo stays null until it is
    /// assigned.
    /// </summary>
    public class DeleteSubSiteResult
    {
        public bool Result;
        public DeletionState Status;
        public SubSiteInfo SiteInfo;
        public string Remarks = string.Empty;
    }

    public class SubSiteInfo
    {
        public string URL;
        public string Id;
        public string Title;
    }

    public class SiteValidationResult
    {
        /// <summary>
        /// Validation message for site column
        /// </summary>
        public string ValidationMessage { get; set; }

        /// <summary>
        /// Validation formula for site column
        /// </summary>
        public string ValidationFormula { get; set; }

        /// <summary>
        /// Get create/update site column validation formula and validation message from Xelemt.
        /// </summary>
        /// <param name="Node">Xelelment to get the create/update site column validation formula and validation message</param>
        /// <returns>Object of SiteValidationResult</returns>
        public static SiteValidationResult GetValidationFormulas(XElement Node)
        {
            string validationMessage = string.Empty;
            string validationFormula = string.Empty;
            try
            {
                // Reads the XElement through an XmlReader into an XmlElement so that the
                // child-element indexer and attribute methods of System.Xml can be used.
                XmlElement item = new XmlDocument().ReadNode(Node.CreateReader()) as XmlElement;
                if (item != null)
                {
                    // Yields the first child element with that name, or null when there is none.
                    XmlElement validation = item[ata.lri()];
                    if (validation != null)
                    {
                        validationFormula = validation.InnerText;

                        if (validation.HasAttribute(ata.jky()))
                        {
                            validationMessage = validation.Attributes[ata.jky()].Value;
                        }
                    }
                }

                // A message without a formula is discarded; for example, a validation element
                // holding only whitespace but carrying a message attribute returns both values as
                // null.
                if (string.IsNullOrWhiteSpace(validationFormula))
                {
                    validationMessage = null;
                    validationFormula = null;
                }
                return new SiteValidationResult
                {
                    ValidationMessage = validationMessage,
                    ValidationFormula = validationFormula
                };
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(new Guid(), ata.hki(), ata.lrj(), ex.Message);
            }

            // Reached only after an exception. Whatever was read before the failure is kept, and
            // each value is turned to null on its own when blank, so a formula read just before
            // the failure survives with a null message.
            if (string.IsNullOrWhiteSpace(validationFormula))
            {
                validationFormula = null;
            }

            if (string.IsNullOrWhiteSpace(validationMessage))
            {
                validationMessage = null;
            }

            return new SiteValidationResult
            {
                ValidationMessage = validationMessage,
                ValidationFormula = validationFormula
            };
        }

        /// <summary>
        /// Get create/update site column validation formula and validation message from SchemaXml.
        /// </summary>
        /// <param name="field"></param>
        /// <returns>Object of SiteValidationResult</returns>
        public static SiteValidationResult GetValidationFormulas(ISPFieldInfo field)
        {
            string validationMessage = string.Empty;
            string validationFormula = string.Empty;
            try
            {
                // A null or malformed SchemaXml throws here; the error is logged and the method
                // returns both values as null, because both are still empty.
                XElement node = XElement.Parse(field.SchemaXml);
                XmlElement item = new XmlDocument().ReadNode(node.CreateReader()) as XmlElement;
                if (item != null)
                {
                    XmlElement validation = item[ata.lri()];
                    if (validation != null)
                    {
                        validationFormula = validation.InnerText;
                        if (validation.HasAttribute(ata.jky()))
                        {
                            validationMessage = validation.Attributes[ata.jky()].Value;
                        }
                    }
                }

                if (string.IsNullOrWhiteSpace(validationFormula))
                {
                    validationMessage = null;
                    validationFormula = null;
                }
                return new SiteValidationResult
                {
                    ValidationMessage = validationMessage,
                    ValidationFormula = validationFormula
                };
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(new Guid(), ata.hki(), ata.lrj(), ex.Message);
            }

            // The same independent blank-to-null handling as the XElement overload applies after a
            // failure.
            if (string.IsNullOrWhiteSpace(validationFormula))
            {
                validationFormula = null;
            }

            if (string.IsNullOrWhiteSpace(validationMessage))
            {
                validationMessage = null;
            }

            return new SiteValidationResult
            {
                ValidationMessage = validationMessage,
                ValidationFormula = validationFormula
            };
        }

        /// <summary>
        /// Get create/update site column calculated formula from Xelemt.
        /// </summary>
        /// <param name="Node">Xelelment to get the create/update site column calculated formula</param>
        /// <returns>Calculated formula</returns>
        public static string GetCalculatedColumnFormula(XElement Node)
        {
            // Returns the inner text of the named child element, or an empty string, not null,
            // when the element is missing or the XML cannot be read; blank text is returned as it
            // is.
            string calcFormula = string.Empty;
            try
            {
                XmlElement item = new XmlDocument().ReadNode(Node.CreateReader()) as XmlElement;
                if (item != null)
                {
                    XmlElement calculated = item[ata.lrg()];
                    if (calculated != null)
                    {
                        return calculated.InnerText;
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(new Guid(), ata.hki(), ata.lrh(), ex.Message);
            }
            return calcFormula;
        }
    }
}
