namespace Pelvera.Dockit.Services15
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.ComponentModel;
    using System.Data;
    using System.IO;
    using System.Text;
    using System.Web;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml;
    using System.Xml.Serialization;
    using System.Runtime.InteropServices;
    using System.Collections;
    using System.Security.Cryptography;
    using Microsoft.SharePoint;
    using Microsoft.SharePoint.Administration;
    using Microsoft.SharePoint.Workflow;
    using Microsoft.SharePoint.Meetings;
    using Microsoft.SharePoint.Taxonomy;
    using Microsoft.SharePoint.BusinessData;
    using Microsoft.SharePoint.BusinessData.Infrastructure;
    using Microsoft.SharePoint.BusinessData.MetadataModel;
    using Microsoft.SharePoint.BusinessData.SharedService;
    using Microsoft.BusinessData;
    using Microsoft.BusinessData.Runtime;
    using Microsoft.BusinessData.MetadataModel;
    using Microsoft.BusinessData.MetadataModel.Collections;
    using System.Web.UI;
    using Microsoft.BusinessData.Infrastructure;
    using Microsoft.SharePoint.BusinessData.Runtime;
    using System.Globalization;
    using Microsoft.Office.Policy;
    using System.Web.Configuration;
    using Microsoft.Office.DocumentManagement;
    using System.Text.RegularExpressions;
    using Microsoft.Office.DocumentManagement.DocumentSets;
    using Microsoft.Office.Server.UserProfiles;
    using Microsoft.Office.Server.Audience;
    using System.Linq;
    using App;

    /// <summary>
    /// An ASP.NET asmx service bound to the SharePoint SOAP namespace and WS-I Basic Profile 1.1.
    /// ASP.NET builds a new instance for each request, so the three header fields below hold only
    /// the headers of the current call and are never shared between calls.
    /// </summary>
    [WebService(Namespace = "http://schemas.microsoft.com/sharepoint/soap/"), WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    public class SPMetadataUpdaterService : System.Web.Services.WebService
    {
        /// <summary>
        /// Filled by ASP.NET from the SOAP header named in SoapHeader("ServiceHeader") on Verify,
        /// BlockedFileTypes and MaximumUploadSize; the field name must match that string exactly.
        /// Because the direction is InOut, the ticket Verify writes here is sent back to the
        /// client.
        /// </summary>
        public SPServiceHeader ServiceHeader;
        /// <summary>
        /// Incoming header for the update methods; VerifyUpdaterHeader reads its ServiceTicket,
        /// RequestToken and RequestParity, and a null value makes that check throw.
        /// </summary>
        public SPMetadataUpdaterHeader UpdaterHeader;
        /// <summary>
        /// Incoming header for the read and helper methods; VerifyFetcherHeader reads its
        /// ServiceTicket and FetchRequestParity and throws when the header is absent.
        /// </summary>
        public SPMetadataFetcherHeader FetcherHeader;

        #region Flags

        /// <summary>
        /// Approval state requested by the client. The numbers 0 to 4 line up with SharePoint's
        /// SPModerationStatusType, which lets the update methods cast directly, for example Draft =
        /// 3 becomes SPModerationStatusType.Draft; renumbering these members would change the
        /// status written to items.
        /// </summary>
        [Serializable, XmlType(TypeName = "SPContentApprovalStatusType", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public enum SPContentApprovalStatusType
        {
            [XmlEnum(Name = "Approved")]
            Approved = 0,
            [XmlEnum(Name = "Denied")]
            Denied = 1,
            [XmlEnum(Name = "Pending")]
            Pending = 2,
            [XmlEnum(Name = "Draft")]
            Draft = 3,
            [XmlEnum(Name = "Scheduled")]
            Scheduled = 4,
        }

        /// <summary>
        /// Tells the update methods how to read each incoming date. Only Utc triggers the
        /// conversion into the web's time zone; Unspecified, Local and ListItem values are written
        /// exactly as received.
        /// </summary>
        [Serializable, XmlType(TypeName = "SPSystemDateTimeKind", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public enum SPSystemDateTimeKind
        {
            [XmlEnum(Name = "Unspecified")]
            Unspecified = 0,
            [XmlEnum(Name = "Utc")]
            Utc = 1,
            [XmlEnum(Name = "Local")]
            Local = 2,
            [XmlEnum(Name = "ListItem")]
            ListItem = 3,
        }

        /// <summary>
        /// Flags choosing which system dates to write; they combine, so 3 asks for both Created and
        /// Modified. DiscussionLastUpdated is written only when the item's list is a discussion
        /// board, and AddOrUpdateListItem ignores it entirely.
        /// </summary>
        [Serializable, Flags, XmlType(TypeName = "SPSystemDateUpdateType", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public enum SPSystemDateUpdateType
        {
            [XmlEnum(Name = "UpdateCreated")]
            UpdateCreated = 1,
            [XmlEnum(Name = "UpdateLastModified")]
            UpdateLastModified = 2,
            [XmlEnum(Name = "DiscussionLastUpdated")]
            DiscussionLastUpdated = 4,
        }

        /// <summary>
        /// Flags choosing which system user fields to write; 3 asks for both author and editor. The
        /// update methods resolve each user from a numeric ID string and fall back to the current
        /// user.
        /// </summary>
        [Serializable, Flags, XmlType(TypeName = "SPSystemUserUpdateType", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public enum SPSystemUserUpdateType
        {
            [XmlEnum(Name = "UpdateCreatedBy")]
            UpdateCreatedBy = 1,
            [XmlEnum(Name = "UpdateLastModifiedBy")]
            UpdateLastModifiedBy = 2,
        }

        /// <summary>
        /// Flags describing a request; UpdateNone is 1, not 0, so code that wants "nothing but
        /// field values" compares for equality with it. The five flags sum to 31, which is why the
        /// update methods pass 1 and 31 as the token range to VerifyUpdaterHeader, and the combined
        /// value, for example UpdateSystemDates|UpdateApprovalStatus = 18, must equal the value
        /// carried in the request token.
        /// </summary>
        [Serializable, Flags, XmlType(TypeName = "SPMetadataUpdateType", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public enum SPMetadataUpdateType
        {
            [XmlEnum(Name = "UpdateNone")]
            UpdateNone = 1,
            [XmlEnum(Name = "UpdateSystemDates")]
            UpdateSystemDates = 2,
            [XmlEnum(Name = "UpdateSystemUsers")]
            UpdateSystemUsers = 4,
            [XmlEnum(Name = "PersistSystemUsers")]
            PersistSystemUsers = 8,
            [XmlEnum(Name = "UpdateApprovalStatus")]
            UpdateApprovalStatus = 16
        }

        /// <summary>
        /// How CreateAlerts treats an alert that already exists for the same user, title and type:
        /// Skip leaves it alone, Merge reports it and still adds a new alert, and Replace deletes
        /// the existing ones before adding.
        /// </summary>
        [Serializable, XmlType(TypeName = "ConflictType", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public enum ConflictType
        {
            Skip = 1,
            Merge = 2,
            Replace = 3
        }

        #endregion

        #region Data Structures

        ///////////////// SPMetadataUpdateDetails /////////////////

        [Serializable, XmlType(TypeName = "SPMetadataUpdateDetails", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public class SPMetadataUpdateDetails
        {
            /// <summary>
            /// SPMetadataUpdateDetails carries one request to UpdateSystemMetadata,
            /// AddOrUpdateListItem or UpdateListItemSystemMetadata. UpdateType picks which groups
            /// of fields are handled, and the three flag enums below narrow each group. Those
            /// methods change the Created, Modified and DiscussionLastUpdated values in this object
            /// in place while converting them.
            /// </summary>
            [XmlElement]
            public SPMetadataUpdateType UpdateType;
            [XmlElement]
            public SPSystemDateUpdateType SystemDateUpdateType;
            [XmlElement]
            public SPSystemUserUpdateType SystemUserUpdateType;
            [XmlElement]
            public SPContentApprovalStatusType ApprovalStatusType;

            /// <summary>
            /// The three kinds default to Utc, so a client that omits these attributes gets its
            /// dates converted from UTC to the web's local time.
            /// </summary>
            [XmlAttribute]
            public SPSystemDateTimeKind CreatedKind = SPSystemDateTimeKind.Utc;
            [XmlAttribute]
            public SPSystemDateTimeKind ModifiedKind = SPSystemDateTimeKind.Utc;
            [XmlAttribute]
            public SPSystemDateTimeKind DiscussionLastUpdatedKind = SPSystemDateTimeKind.Utc;


            /// <summary>
            /// DateTime.MinValue, the value left when the attribute is omitted, is treated by every
            /// update method as "use the current time".
            /// </summary>
            [XmlAttribute]
            public DateTime Created;
            [XmlAttribute]
            public DateTime Modified;
            /// <summary>
            /// CreatedBy and ModifiedBy are expected to hold a numeric SharePoint user ID as text,
            /// for example "17". Anything that does not parse as Int32, including a login name,
            /// makes the methods fall back to the current user.
            /// </summary>
            [XmlAttribute]
            public String CreatedBy;
            [XmlAttribute]
            public String ModifiedBy;
            [XmlAttribute]
            public DateTime DiscussionLastUpdated;
            /// <summary>
            /// Moderation comment written with the approval status; also written again after later
            /// saves so that it survives them.
            /// </summary>
            [XmlAttribute]
            public String Comment;
            /// <summary>
            /// Selects the folder path in UpdateSystemMetadata; in the other update methods it only
            /// narrows some conditions.
            /// </summary>
            [XmlAttribute]
            public Boolean IsFolder;
            /// <summary>
            /// When true, AddOrUpdateListItem and UpdateListItemSystemMetadata save without a
            /// normal Update: they use the publish-level write, SystemUpdate or
            /// UpdateOverwriteVersion instead.
            /// </summary>
            [XmlAttribute]
            public Boolean SuppressVersion;
            /// <summary>
            /// Gates the publish-level write in the suppress-version paths and selects which error
            /// prefix AddOrUpdateListItem uses when that write fails.
            /// </summary>
            [XmlAttribute]
            public Boolean AllowUnsafeUpdates;
            /// <summary>
            /// When true, UpdateSystemMetadata turns off minor versions on the item's list for the
            /// duration of a non-folder update and sets them back to true afterwards.
            /// </summary>
            [XmlAttribute]
            public Boolean IsFilePublishNeeded;
        }

        ///////////////// LobSystemDetails /////////////////

        [Serializable, XmlType(TypeName = "LobSystemDetails", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public class LobSystemDetails
        {
            /// <summary>
            /// Returned by GetLobRecordByID. PropertyFieldName is the entity's first identifier
            /// name with any resource prefix and suffix stripped, and PropertyFieldKey is that
            /// identifier's value as text.
            /// </summary>
            [XmlElement]
            public String PropertyFieldName;
            [XmlElement]
            public String PropertyFieldKey;
            /// <summary>
            /// Holds the key re-encoded with EntityInstanceIdEncoder. GetLobRecordByID compares it,
            /// ignoring case, with the encoded ID it was given before it reads any secondary
            /// values.
            /// </summary>
            [XmlElement]
            public String EncodedPropertyFieldKey;
            /// <summary>
            /// Created empty so GetLobRecordByID can add to it directly; it serializes as a
            /// SecondaryBdcValues element with one BdcValue child per field of the specific finder
            /// view.
            /// </summary>
            [XmlArray("SecondaryBdcValues"), XmlArrayItem("BdcValue")]
            public List<SecondaryBdcDetails> SecondaryBdcValues = new List<SecondaryBdcDetails>();
        }

        ///////////////// SecondaryBdcDetails /////////////////

        [Serializable, XmlType(TypeName = "SecondaryBdcDetails", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public class SecondaryBdcDetails
        {
            [XmlElement]
            public String SecondaryBdcFieldName;
            [XmlElement]
            public String SecondaryBdcFieldValue;

            /// <summary>
            /// The public parameterless constructor is needed by XmlSerializer; the internal one is
            /// used when GetLobRecordByID records a field name and its formatted value.
            /// </summary>
            public SecondaryBdcDetails() { }
            internal SecondaryBdcDetails(String fieldName, String fieldValue)
            {
                this.SecondaryBdcFieldName = fieldName;
                this.SecondaryBdcFieldValue = fieldValue;
            }
        }

        ///////////////// SPGlobalAudience /////////////////

        [Serializable, XmlType(TypeName = "SPGlobalAudience", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public class SPGlobalAudience
        {
            [XmlElement]
            public String AudienceName;
            [XmlElement]
            public String AudienceID;

            /// <summary>
            /// XmlSerializer needs the parameterless constructor; GetGlobalAudiences uses the
            /// internal one, storing the audience Guid as its string form.
            /// </summary>
            public SPGlobalAudience() { }
            internal SPGlobalAudience(String audienceName, String audienceID)
            {
                this.AudienceName = audienceName;
                this.AudienceID = audienceID;
            }
        }

        ///////////////// AlertDetail /////////////////

        [Serializable, XmlType(TypeName = "AlertDetail", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public class AlertDetail
        {
            /// <summary>
            /// One alert as exchanged between GetAlerts and CreateAlerts. The Int32 members hold
            /// SharePoint enum values (alert type, frequency, status, event type, delivery
            /// channels) cast to int, and CreateAlerts casts them straight back, so the numbers
            /// must come from the same enums.
            /// </summary>
            [XmlAttribute]
            public String Title;
            [XmlAttribute]
            public String UserName;
            [XmlAttribute]
            public String ListName;
            /// <summary>
            /// Filled by GetAlerts only for item alerts; CreateAlerts uses it with GetItemById on
            /// the named list.
            /// </summary>
            [XmlAttribute]
            public Int32 ItemID;
            /// <summary>
            /// MatchID holds a Guid string for custom alerts; CreateAlerts passes it to new Guid,
            /// so any other text fails that detail.
            /// </summary>
            [XmlAttribute]
            public String MatchID;
            [XmlAttribute]
            public String AlertTemplate;
            /// <summary>
            /// Kept as text; GetAlerts fills it only when AlertFrequency is above 0, and
            /// CreateAlerts parses it with DateTime.Parse only in that same case.
            /// </summary>
            [XmlAttribute]
            public String AlertTime;
            [XmlAttribute]
            public String DynamicRecipients;
            [XmlAttribute]
            public Int32 AlertFrequency;
            [XmlAttribute]
            public Int32 AlertType;
            [XmlAttribute]
            public Int32 AlertStatus;
            [XmlAttribute]
            public Int32 EventType;
            [XmlAttribute]
            public Int32 DeliveryChannel;
            [XmlAttribute]
            public Boolean AlwaysNotify;
            [XmlAttribute]
            public String Filter;
            /// <summary>
            /// GetAlerts never sets this, so alerts read and written back unchanged fall under Skip
            /// unless the client changes it.
            /// </summary>
            [XmlAttribute]
            public ConflictType Conflict = ConflictType.Skip;
        }

        /// <summary>
        /// Represents a Site Collection
        /// </summary>
        public class SiteCollectionDetails
        {
            /// <summary>
            /// Filled by GetSiteCollection from the context site and the web it opens; WebAppURL is
            /// left unset there.
            /// </summary>
            public String WebAppURL;
            public String SiteCollectionURL;
            public String Title;
            public String Description;
            /// <summary>
            /// Taken from the web's Language, which is a locale ID such as 1033.
            /// </summary>
            public UInt32 LCID;
            public String WebTemplate;
            public String OwnerLoginName;
            public String OwnerName;
            public String OwnerEmail;

            public SiteCollectionDetails()
            {
            }

            public SiteCollectionDetails(String webAppURL, String siteCollectionURL, String title, String description, UInt32 lcid, String webTemplate, String ownerLoginName, String ownerName, String ownerEmail)
            {
                this.WebAppURL = webAppURL;
                this.SiteCollectionURL = siteCollectionURL;
                this.Title = title;
                this.Description = description;
                this.LCID = lcid;
                this.WebTemplate = webTemplate;
                this.OwnerLoginName = ownerLoginName;
                this.OwnerName = ownerName;
                this.OwnerEmail = ownerEmail;
            }
        }

        /// <summary>
        /// Represents a Managed Term
        /// </summary>
        public class TermDetails
        {
            /// <summary>
            /// TermGUID is the term's Guid text, TermPath comes from Term.GetPath and TermWssID is
            /// the term's ID in the site's hidden taxonomy list as text, or "-1" when that lookup
            /// fails or finds nothing.
            /// </summary>
            public String TermGUID;
            public String TermLabel;
            public String TermPath;
            public String TermWssID;

            public TermDetails()
            {
            }

            public TermDetails(String termGuid, String termLabel, String termPath, String termWssID)
            {
                this.TermGUID = termGuid;
                this.TermLabel = termLabel;
                this.TermPath = termPath;
                this.TermWssID = termWssID;
            }
        }


        /// <summary>
        /// Represents a Term Set from a Term Store
        /// </summary>
        public class TermSetDetails
        {
            /// <summary>
            /// A term set with the names and Guid strings of its parent group and term store; the
            /// constructor maps groupName and termstoreName onto the Parent* fields.
            /// </summary>
            public String TermSetName;
            public String TermSetGUID;
            public String ParentGroupName;
            public String ParentGroupGUID;
            public String ParentTermStoreName;
            public String ParentTermStoreGUID;

            public TermSetDetails()
            {
            }

            public TermSetDetails(String termSetName, String termSetGUID, String groupName, String groupGUID, String termstoreName, String termstoreGUID)
            {
                this.TermSetName = termSetName;
                this.TermSetGUID = termSetGUID;
                this.ParentGroupName = groupName;
                this.ParentGroupGUID = groupGUID;
                this.ParentTermStoreName = termstoreName;
                this.ParentTermStoreGUID = termstoreGUID;
            }
        }

        /// <summary>
        /// Represents an external content type that is registered in the Business Connectivity Services.
        /// </summary>
        public class ExternalContentTypeDetails
        {
            /// <summary>
            /// Built by GetExternalContentTypeInformation. SystemInstance holds the LOB system's
            /// default display name, and SecondaryFields holds the names of the fields in the
            /// entity's finder view.
            /// </summary>
            public String EntityName;
            public String EntityNameSpace;
            public String SystemInstance;
            public List<String> SecondaryFields;

            public ExternalContentTypeDetails()
            {
            }

            public ExternalContentTypeDetails(String entityName, String entityNameSpace, String systemInstance, List<String> secondaryFields)
            {
                this.EntityName = entityName;
                this.EntityNameSpace = entityNameSpace;
                this.SystemInstance = systemInstance;
                this.SecondaryFields = secondaryFields;
            }
        }



        /// <summary>
        /// Represents the metadata stack of the file version.
        /// </summary>
        [Serializable, XmlType(TypeName = "VersionStack", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public class VersionStack
        {
            /// <summary>
            /// Label of one item version, taken from SPListItemVersion.VersionLabel, such as "2.0".
            /// </summary>
            [XmlElement]
            public string versionID = string.Empty;

            /// <summary>
            /// One name and value pair for each field of that version that had a non-null value;
            /// user fields hold the login name.
            /// </summary>
            [XmlElement]
            public List<StackDictionary> metadataTable = new List<StackDictionary>();
        }

        /// <summary>
        /// Represents the dictionary structure for the particular metadata and
        /// its column value.
        /// This class is part of the VersionStack.
        /// </summary>
        [Serializable, XmlType(TypeName = "StackDictionary", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public class StackDictionary
        {
            /// <summary>
            /// fieldName is the internal field name; value is the field's text, or the user's login
            /// name for user fields.
            /// </summary>
            [XmlElement]
            public string fieldName;
            [XmlElement]
            public string value;
        }

        #endregion

        /// <summary>
        /// Handshake that issues a ticket. The header must carry a parity string that
        /// VerifyServiceParity accepts and one of the three supported service versions; a fault is
        /// thrown otherwise. Returns true and puts a fresh ticket in the outgoing header only when
        /// a current SPWeb is available.
        /// </summary>
        [WebMethod, SoapHeader("ServiceHeader", Direction = SoapHeaderDirection.InOut)]
        public bool Verify()
        {
            SPWeb spWeb = null;
            bool returnValue = false;

            if (this.ServiceHeader != null)
            {
                // The ticket is cleared first, so every failure path, including the false return,
                // sends back an empty ticket and never an earlier one.
                this.ServiceHeader.ServiceTicket = String.Empty;
                // Parity is checked before the version; VerifyServiceParity can also throw its own
                // fault when the calibrator call fails.
                if ((this.ServiceHeader.ServiceParity != null) && (this.VerifyServiceParity(this.ServiceHeader.ServiceParity)))
                {
                    // String equality with null is allowed in C#, so this line is fine when
                    // ServiceVersion is null; the next line then rejects null explicitly with the
                    // version fault.
                    bool validServiceVersion = (this.ServiceHeader.ServiceVersion == ResourceStrings.SupportedServiceVersion1() || this.ServiceHeader.ServiceVersion == ResourceStrings.SupportedServiceVersion2() || this.ServiceHeader.ServiceVersion == ResourceStrings.SupportedServiceVersion3());
                    if (this.ServiceHeader.ServiceVersion == null || !validServiceVersion)
                    {
                        throw new SoapHeaderException(ResourceStrings.InvalidServiceVersionMessage(), SoapException.ClientFaultCode);
                    }
                    try
                    {
                        // Any exception while reading the context web is turned into a false
                        // return rather than a fault.
                        spWeb = SPContext.Current.Web;

                        if (spWeb != null)
                        {
                            returnValue = true;
                        }
                        else
                        {
                            returnValue = false;
                        }
                    }
                    catch (Exception)
                    {
                        returnValue = false;
                    }
                    finally
                    {
                        spWeb = null;
                    }

                    if (returnValue)
                    {
                        // Only a successful handshake gets a ticket; VerifyTicket later accepts
                        // any GUID-shaped string carrying the same embedded identifier.
                        this.ServiceHeader.ServiceTicket = this.GenerateServiceTicket();
                    }
                }
                else
                {
                    throw new SoapException(ResourceStrings.InvalidServiceParityMessage(), SoapException.ClientFaultCode);
                }
            }
            else
            {
                // A header object is created before throwing so the InOut header sent back is
                // present but holds empty ticket, parity and version values.
                this.ServiceHeader = new SPServiceHeader();
                this.ServiceHeader.ServiceTicket = String.Empty;
                this.ServiceHeader.ServiceParity = String.Empty;
                this.ServiceHeader.ServiceVersion = String.Empty;
                throw new SoapException(ResourceStrings.MissingServiceHeaderMessage(), SoapException.ClientFaultCode);
            }

            return returnValue;
        }

        /// <summary>
        /// Returns the server's machine name. The header is declared but not checked here; a
        /// failure leaves the result empty and puts the exception message in errorMessage instead
        /// of throwing.
        /// </summary>
        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public String GetHostName(out String errorMessage)
        {
            String hostName = String.Empty;
            errorMessage = String.Empty;

            try
            {
                hostName = Environment.MachineName;
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
            }

            return hostName;
        }

        /// <summary>
        /// Rewrites system metadata on a folder or file. VerifyUpdaterHeader must accept a token
        /// equal to details.UpdateType. Folders take their own path; for files, UpdateSystemUsers
        /// re-adds the file with chosen users, and otherwise one of four branches chooses dates,
        /// editor and approval work from the flags. Failures are reported as SoapException faults
        /// with a ResourceStrings prefix.
        /// </summary>
        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public void UpdateSystemMetadata(string itemUrl, SPMetadataUpdateDetails details)
        {
            // When the context web is null the whole method does nothing and returns normally.
            SPWeb currWeb = SPContext.Current.Web;
            SPFile file = null;
            SPFolder folder = null;
            SPList list = null;
            SPListItem item = null;
            SPRegionalSettings regionalSettings = null;
            SPTimeZone timeZone = null;
            // Copied before the try so the finally block at the end can still decide whether to
            // restore minor versions after a failure.
            Boolean isFilePublishNeeded = details.IsFilePublishNeeded;
            // VerifyUpdaterHeader either returns true or throws, so only a null web can skip the
            // body. Example: UpdateType 18, dates plus approval, needs a request token whose value
            // is 18; a token of 2 is rejected as a mismatch even though it lies in range.
            if (this.VerifyUpdaterHeader((int)details.UpdateType, 1, 31) && (currWeb != null))
            {

                //convert LocalTime for List Item into UTCTime as per local time zone. 
                if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                {
                    // Regional settings are read only when dates are requested; the time zone is
                    // used only in the three conversions below.
                    regionalSettings = currWeb.RegionalSettings;
                    timeZone = regionalSettings.TimeZone;
                    // Runs only for a Utc kind whose date flag is also set. MinValue becomes
                    // DateTime.Now; any other value is moved from UTC into the web's time zone and
                    // written back into details, so the branches below read the converted value.
                    // Example: 10:00 UTC on a web two hours ahead becomes 12:00. A failed
                    // conversion also becomes DateTime.Now.
                    if (details.CreatedKind == SPSystemDateTimeKind.Utc && ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated))
                    {
                        try { details.Created = (details.Created.CompareTo(DateTime.MinValue) != 0) ? timeZone.UTCToLocalTime(details.Created) : DateTime.Now; }
                        catch (Exception) { details.Created = DateTime.Now; }
                    }
                    // Same conversion for Modified, gated on its own kind and the
                    // UpdateLastModified flag.
                    if (details.ModifiedKind == SPSystemDateTimeKind.Utc && ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified))
                    {
                        try { details.Modified = (details.Modified.CompareTo(DateTime.MinValue) != 0) ? timeZone.UTCToLocalTime(details.Modified) : DateTime.Now; }
                        catch (Exception) { details.Modified = DateTime.Now; }
                    }
                    // Same conversion for DiscussionLastUpdated, gated on its kind and flag; the
                    // value is only used later on discussion boards.
                    if (details.DiscussionLastUpdatedKind == SPSystemDateTimeKind.Utc && ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated))
                    {
                        try { details.DiscussionLastUpdated = (details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) != 0) ? timeZone.UTCToLocalTime(details.DiscussionLastUpdated) : DateTime.Now; }
                        catch (Exception) { details.DiscussionLastUpdated = DateTime.Now; }
                    }
                }

                // Folder path: dates and users are written to the folder's list item first and
                // saved with UpdateOverwriteVersion, then the approval status is applied, which
                // for some statuses means writing the same values a second time.
                if (details.IsFolder)
                {
                    SPUser createdBy, modifiedBy;
                    // These locals default to now and keep the values that are written, because
                    // the default approval case below writes them again after its Update.
                    DateTime created = System.DateTime.Now,
                             modified = System.DateTime.Now,
                             discussionLastUpdated = System.DateTime.Now;
                    // -1 means "no numeric user ID was given"; PerformUserConversion sets these
                    // only when details carry a user string.
                    int userCreatedBy = -1,
                        userModifiedBy = -1;
                    // Becomes true when any field has been assigned, so the item is saved only
                    // when something changed.
                    bool itemUpdated = false;
                    createdBy = currWeb.CurrentUser;
                    modifiedBy = currWeb.CurrentUser;

                    // item stays null when GetFolder returns null; the field writes below then
                    // fail and are reported under the dates or users prefix.
                    folder = currWeb.GetFolder(itemUrl);
                    if (folder != null)
                        item = folder.Item;

                    if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                    {
                        try
                        {
                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                            {
                                // MinValue still maps to now here because the conversion above
                                // runs only for the Utc kind.
                                created = (details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Created;
                                item[ResourceStrings.CreatedFieldName()] = created;
                                itemUpdated = true;
                            }
                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                            {
                                modified = (details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Modified;
                                item[ResourceStrings.ModifiedFieldName()] = modified;
                                itemUpdated = true;
                            }
                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
                            {
                                discussionLastUpdated = (details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.DiscussionLastUpdated;
                                // The discussion date is written, and itemUpdated set, only on a
                                // discussion board list; on other lists this flag has no effect.
                                if (item.ParentList.BaseTemplate == SPListTemplateType.DiscussionBoard)
                                {
                                    item[ResourceStrings.DiscussionLastUpdatedFieldName()] = discussionLastUpdated;
                                    itemUpdated = true;
                                }
                            }
                        }
                        catch (Exception updDatesExp)
                        {
                            // Any failure while writing dates is reported as one fault with the
                            // system-dates prefix, ahead of any user or approval work.
                            throw new SoapException(ResourceStrings.UpdateSystemDatesErrorPrefix() + updDatesExp.Message, SoapException.ClientFaultCode);
                        }
                    }
                    if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers)
                    {
                        try
                        {
                            // The same flag is tested again inside the try. A lookup failure, such
                            // as GetByID with an ID that has no user in AllUsers, falls back to
                            // the current user, and the finally block writes whichever user was
                            // chosen in every case.
                            if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                            {
                                try
                                {
                                    if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                                    {
                                        // Example: "17" resolves to user 17; null skips the parse
                                        // so the ID stays -1; "abc" parses to -1. Both of the last
                                        // two give the current user.
                                        if (details.CreatedBy != null)
                                            this.PerformUserConversion(details.CreatedBy, out userCreatedBy);
                                        if (userCreatedBy != -1)
                                            createdBy = currWeb.AllUsers.GetByID(userCreatedBy);
                                        else
                                            createdBy = currWeb.CurrentUser;
                                    }
                                    else
                                    {
                                        createdBy = currWeb.CurrentUser;
                                    }
                                }
                                catch (Exception)
                                {
                                    createdBy = currWeb.CurrentUser;
                                }
                                finally
                                {
                                    item[ResourceStrings.CreatedByFieldName()] = createdBy;
                                    itemUpdated = true;
                                }
                            }
                            // Same resolution for the editor, written to the ModifiedBy field in
                            // the finally block.
                            if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                            {
                                try
                                {
                                    if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                    {
                                        if (details.ModifiedBy != null)
                                            this.PerformUserConversion(details.ModifiedBy, out userModifiedBy);
                                        if (userModifiedBy != -1)
                                            modifiedBy = currWeb.AllUsers.GetByID(userModifiedBy);
                                        else
                                            modifiedBy = currWeb.CurrentUser;
                                    }
                                    else
                                    {
                                        modifiedBy = currWeb.CurrentUser;
                                    }
                                }
                                catch (Exception)
                                {
                                    modifiedBy = currWeb.CurrentUser;
                                }
                                finally
                                {
                                    item[ResourceStrings.ModifiedByFieldName()] = modifiedBy;
                                    itemUpdated = true;
                                }
                            }
                        }
                        catch (Exception updUsersExp)
                        {
                            // Reached only if writing the field itself fails, since user lookup
                            // failures were already absorbed above.
                            throw new SoapException(ResourceStrings.UpdateSystemUsersErrorPrefix() + updUsersExp.Message, SoapException.ClientFaultCode);
                        }
                    }

                    // Saves the new dates and users into the current version without creating a
                    // new one, before any approval change.
                    if (itemUpdated)
                        item.UpdateOverwriteVersion();

                    // Approval for folders: Pending and Scheduled only set moderation data on top
                    // of the saved values, while the other statuses save first and then restore
                    // dates and users.
                    if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
                    {
                        switch (details.ApprovalStatusType)
                        {
                            // Pending and Scheduled: moderation comment and status are set after
                            // the overwrite save. If dates or users were already saved,
                            // SystemUpdate stores the status without changing Modified or Editor.
                            case SPContentApprovalStatusType.Pending:
                            case SPContentApprovalStatusType.Scheduled:
                                if (item.ModerationInformation != null)
                                {
                                    item.ModerationInformation.Comment = details.Comment;
                                    item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                    if (itemUpdated)
                                        item.SystemUpdate();
                                    //There is no itemupdated. Because only UpdateApprovalStatus is passed. So need to update the item.
                                    else
                                        item.Update();
                                }
                                break;
                            // Approved, Denied and Draft: Update stores the moderation change and
                            // can stamp new Modified and Editor values. The captured dates and
                            // users are therefore assigned again below and saved with
                            // SystemUpdate.
                            default:
                                if (item.ModerationInformation != null)
                                {
                                    item.ModerationInformation.Comment = details.Comment;
                                    item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                    item.Update();
                                }
                                // Reset so the second save happens only when at least one value is
                                // written again below.
                                itemUpdated = false;
                                if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                                {
                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                    {
                                        item[ResourceStrings.CreatedFieldName()] = created;
                                        itemUpdated = true;
                                    }
                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                    {
                                        item[ResourceStrings.ModifiedFieldName()] = modified;
                                        itemUpdated = true;
                                    }
                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
                                    {
                                        if (item.ParentList.BaseTemplate == SPListTemplateType.DiscussionBoard)
                                        {
                                            item[ResourceStrings.DiscussionLastUpdatedFieldName()] = discussionLastUpdated;
                                            itemUpdated = true;
                                        }
                                    }
                                }
                                if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers)
                                {
                                    try
                                    {
                                        // Both user fields are written whenever UpdateSystemUsers
                                        // is set, so a field whose own flag was off receives the
                                        // current user held in its local.
                                        item[ResourceStrings.CreatedByFieldName()] = createdBy;
                                        item[ResourceStrings.ModifiedByFieldName()] = modifiedBy;
                                        itemUpdated = true;
                                    }
                                    catch (Exception updUsersExp)
                                    {
                                        throw new SoapException(ResourceStrings.UpdateSystemUsersErrorPrefix() + updUsersExp.Message, SoapException.ClientFaultCode);
                                    }
                                }
                                if (itemUpdated)
                                {
                                    // The comment is set again because the Update above may have
                                    // consumed it; this check is always true inside the approval
                                    // branch.
                                    if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
                                    {
                                        if (item.ModerationInformation != null)
                                            item.ModerationInformation.Comment = details.Comment;
                                    }
                                    item.SystemUpdate();
                                }
                                break;
                        }
                    }
                }
                else
                {
                    // File path with UpdateSystemUsers: the author and editor are applied by
                    // adding the file through the web's file collection. When this flag is set,
                    // the dates and approval branches below do not run for files.
                    if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers && !details.IsFolder)
                    {

                        // Both users default to the caller and are replaced only when a numeric ID
                        // resolves through AllUsers.GetByID; lookup failures are not absorbed here
                        // and go to the catch below.
                        SPUser createdBy = currWeb.CurrentUser;
                        SPUser modifiedBy = currWeb.CurrentUser;
                        Int32 userCreatedBy = -1;
                        Int32 userModifiedBy = -1;
                        try
                        {
                            if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                            {
                                if (details.CreatedBy != null)
                                    this.PerformUserConversion(details.CreatedBy, out userCreatedBy);

                                if (userCreatedBy != -1)
                                    createdBy = currWeb.AllUsers.GetByID(userCreatedBy);
                            }
                            if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                            {
                                if (details.ModifiedBy != null)
                                    this.PerformUserConversion(details.ModifiedBy, out userModifiedBy);
                                if (userModifiedBy != -1)
                                    modifiedBy = currWeb.AllUsers.GetByID(userModifiedBy);
                            }

                            // Adds a file at itemUrl with an empty byte array, the resolved author
                            // and editor, and the current UTC time for both timestamps, so
                            // requested dates are not used on this path.
                            currWeb.Files.Add(itemUrl, new byte[0], createdBy, modifiedBy, System.DateTime.Now.ToUniversalTime(), System.DateTime.Now.ToUniversalTime());
                        }
                        catch (Exception fileUpdExcep)
                        {
                            throw new SoapException(ResourceStrings.UpdateSystemUsersErrorPrefix() + fileUpdExcep.Message, SoapException.ClientFaultCode);
                        }
                    }
                    else
                    {
                        // Remaining file cases. Exactly one of four branches runs, in priority
                        // order: approval plus dates, approval only, dates only, or editor only.
                        try
                        {
                            if (details.IsFolder)
                            {
                                folder = currWeb.GetFolder(itemUrl);
                                if (folder != null)
                                {
                                    item = folder.Item;
                                    list = item.ParentList;
                                    if (isFilePublishNeeded)
                                    {
                                        list.EnableMinorVersions = false;
                                        list.Update();
                                    }
                                }
                            }
                            else
                            {
                                // item and list stay null when no file is returned, in which case
                                // no branch runs and only the finally block acts.
                                file = currWeb.GetFile(itemUrl);
                                if (file != null)
                                {
                                    item = file.Item;
                                    list = item.ParentList;

                                    // Minor versions are turned off and the list saved before any
                                    // item change. The finally block turns them back on even when
                                    // the update fails.
                                    if (isFilePublishNeeded)
                                    {
                                        list.EnableMinorVersions = false;
                                        list.Update();
                                    }
                                }
                            }

                            if (item != null)
                            {
                                // Dates and approval together; the moderation status decides
                                // whether dates are written before or after the status change.
                                if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus &&
                                    (details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates &&
                                    !details.IsFolder)
                                {
                                    // The editor is taken from details only when
                                    // PersistSystemUsers and UpdateLastModifiedBy are both set and
                                    // ModifiedBy parses; otherwise the Editor field is left
                                    // untouched.
                                    Int32 userModifiedBy = -1;
                                    SPUser modifiedBy = currWeb.CurrentUser;
                                    if (((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers) &&
                                        ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy))
                                    {
                                        if (details.ModifiedBy != null)
                                            PerformUserConversion(details.ModifiedBy, out userModifiedBy);
                                        if (userModifiedBy != -1)
                                            modifiedBy = currWeb.AllUsers.GetByID(userModifiedBy);
                                    }
                                    switch (details.ApprovalStatusType)
                                    {
                                        // Pending, Draft and Scheduled: dates and editor are
                                        // written and saved with UpdateOverwriteVersion, then the
                                        // moderation data follows with SystemUpdate so the saved
                                        // dates stay as written.
                                        case SPContentApprovalStatusType.Pending:
                                        case SPContentApprovalStatusType.Draft:
                                        case SPContentApprovalStatusType.Scheduled:
                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                                item[ResourceStrings.CreatedFieldName()] = (details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Created;
                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                                item[ResourceStrings.ModifiedFieldName()] = (details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Modified;
                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
                                                if (item.ParentList.BaseTemplate == SPListTemplateType.DiscussionBoard)
                                                    item[ResourceStrings.DiscussionLastUpdatedFieldName()] = (details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.DiscussionLastUpdated;
                                            // userModifiedBy stays -1 unless the flags and parse
                                            // above succeeded, so the editor is written only for a
                                            // resolved ID.
                                            if (userModifiedBy != -1)
                                                item[ResourceStrings.ModifiedByFieldName()] = modifiedBy;

                                            item.UpdateOverwriteVersion();

                                            //Set Comment and Approval Status after the item is updated.
                                            if (item.ModerationInformation != null)
                                            {
                                                item.ModerationInformation.Comment = details.Comment;
                                                item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                item.SystemUpdate();
                                            }

                                            break;

                                        // Approved and Denied: the editor is saved first, and the
                                        // moderation Update runs only when the status actually
                                        // changes. Dates, and for Denied the editor, are then
                                        // written again and saved with SystemUpdate.
                                        default:
                                            if (userModifiedBy != -1)
                                            {
                                                item[ResourceStrings.ModifiedByFieldName()] = modifiedBy;
                                                item.UpdateOverwriteVersion();
                                            }

                                            if ((item.ModerationInformation != null) && (item.ModerationInformation.Status != (SPModerationStatusType)details.ApprovalStatusType))
                                            {
                                                item.ModerationInformation.Comment = details.Comment;
                                                item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                item.Update();
                                            }

                                            // SystemUpdate overrides ModeratonInformation,EditorAndTimeStamp(Modified,ModifiedBy), so we need to set it after UnPublish
                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                                item[ResourceStrings.CreatedFieldName()] = (details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Created;
                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                                item[ResourceStrings.ModifiedFieldName()] = (details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Modified;
                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
                                                if (item.ParentList.BaseTemplate == SPListTemplateType.DiscussionBoard)
                                                    item[ResourceStrings.DiscussionLastUpdatedFieldName()] = (details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.DiscussionLastUpdated;
                                            // For Approved the editor is not written again after
                                            // the status change.
                                            if ((details.ApprovalStatusType != SPContentApprovalStatusType.Approved) && userModifiedBy != -1)
                                                item[ResourceStrings.ModifiedByFieldName()] = modifiedBy;
                                            if (item.ModerationInformation != null)
                                                item.ModerationInformation.Comment = details.Comment;

                                            item.SystemUpdate();

                                            break;
                                    }
                                }
                                else if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
                                {
                                    Int32 userModifiedBy = -1;
                                    SPUser modifiedBy = currWeb.CurrentUser;
                                    // IsFolder is always false in this part of the method, so the
                                    // condition hinges on the two flags and a non-null ModifiedBy.
                                    if (((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers) &&
                                        ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy) &&
                                        (!details.IsFolder) &&
                                        (details.ModifiedBy != null))
                                    {
                                        PerformUserConversion(details.ModifiedBy, out userModifiedBy);
                                    }
                                    if (userModifiedBy != -1)
                                    {
                                        modifiedBy = currWeb.AllUsers.GetByID(userModifiedBy);
                                        switch (details.ApprovalStatusType)
                                        {
                                            // The editor is saved into the current version before
                                            // the moderation change, and SystemUpdate then stores
                                            // the status without replacing that editor.
                                            case SPContentApprovalStatusType.Pending:
                                            case SPContentApprovalStatusType.Scheduled:
                                                item[ResourceStrings.ModifiedByFieldName()] = modifiedBy;

                                                item.UpdateOverwriteVersion();

                                                //Set Comment and Approval Status after the item is updated.
                                                if (item.ModerationInformation != null)
                                                {
                                                    item.ModerationInformation.Comment = details.Comment;
                                                    item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                    item.SystemUpdate();
                                                }

                                                break;

                                            // Approved, Denied and Draft: the moderation Update
                                            // runs only if the status differs from the current
                                            // one, and the editor is written again afterwards so
                                            // the final SystemUpdate keeps it.
                                            default:
                                                item[ResourceStrings.ModifiedByFieldName()] = modifiedBy;
                                                item.UpdateOverwriteVersion();

                                                if ((item.ModerationInformation != null) && (item.ModerationInformation.Status != (SPModerationStatusType)details.ApprovalStatusType))
                                                {
                                                    item.ModerationInformation.Comment = details.Comment;
                                                    item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                    item.Update();
                                                }

                                                // SystemUpdate overrides ModeratonInformation,EditorAndTimeStamp(Modified,ModifiedBy), so we need to set it after UnPublish
                                                item[ResourceStrings.ModifiedByFieldName()] = modifiedBy;
                                                if (item.ModerationInformation != null)
                                                    item.ModerationInformation.Comment = details.Comment;

                                                item.SystemUpdate();

                                                break;
                                        }
                                    }
                                    else
                                    {
                                        // No editor to keep, so a plain Update is used, which also
                                        // stamps new Modified and Editor values.
                                        if (item.ModerationInformation != null)
                                        {
                                            item.ModerationInformation.Comment = details.Comment;
                                            item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                            item.Update();
                                        }
                                    }
                                }
                                else if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates && !details.IsFolder)
                                {
                                    Int32 userModifiedBy = -1;
                                    SPUser modifiedBy = currWeb.CurrentUser;
                                    if (((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers) &&
                                        ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy) &&
                                        (!details.IsFolder) &&
                                        (details.ModifiedBy != null))
                                    {
                                        PerformUserConversion(details.ModifiedBy, out userModifiedBy);
                                    }
                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                        item[ResourceStrings.CreatedFieldName()] = (details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Created;
                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                        item[ResourceStrings.ModifiedFieldName()] = (details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Modified;
                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
                                        if (item.ParentList.BaseTemplate == SPListTemplateType.DiscussionBoard)
                                            item[ResourceStrings.DiscussionLastUpdatedFieldName()] = (details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.DiscussionLastUpdated;

                                    if (userModifiedBy != -1)
                                    {
                                        modifiedBy = currWeb.AllUsers.GetByID(userModifiedBy);
                                        item[ResourceStrings.ModifiedByFieldName()] = modifiedBy;
                                    }

                                    item.UpdateOverwriteVersion();
                                }
                                else if ((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers &&
                                         (details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy && !details.IsFolder)
                                {
                                    Int32 userModifiedBy = -1;
                                    SPUser modifiedBy = currWeb.CurrentUser;
                                    if (details.ModifiedBy != null)
                                        PerformUserConversion(details.ModifiedBy, out userModifiedBy);
                                    if (userModifiedBy != -1)
                                    {
                                        modifiedBy = currWeb.AllUsers.GetByID(userModifiedBy);
                                        item[ResourceStrings.ModifiedByFieldName()] = modifiedBy;
                                        item.UpdateOverwriteVersion();
                                    }
                                }
                            }
                        }
                        catch (Exception updateMetadataException)
                        {
                            // Any failure in the file branches, including a failed GetByID, is
                            // reported with the system-metadata prefix.
                            throw new SoapException(ResourceStrings.UpdateSystemMetadataErrorPrefix() + updateMetadataException.Message, SoapException.ClientFaultCode);
                        }
                        finally
                        {
                            // EnableMinorVersions is set to true and the list saved whenever the
                            // publish flag was given and a list was found, including after a
                            // failure.
                            file = null;
                            item = null;
                            if (isFilePublishNeeded)
                            {
                                if (list != null)
                                {
                                    list.EnableMinorVersions = true;
                                    list.Update();
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Writes field values from XML onto the item at itemUrl and saves it with SystemUpdate or
        /// Update as the flag says. Each field element names an internal field name; date fields
        /// are parsed as UTC and converted into the web's time zone, while other values are
        /// assigned as raw text. A field that cannot be written is skipped silently.
        /// </summary>
        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public void UpdateListItem(String itemUrl, Boolean doesVersionSupressRequired, XmlElement updateXml)
        {
            SPWeb currWeb = SPContext.Current.Web;
            // A null updateXml makes the method return without loading anything.
            if (updateXml != null)
            {
                SPListItem currListItem = null;
                try
                {
                    // When the lookup returns null nothing is written and no fault is raised; a
                    // lookup that throws is reported with the update-list-item prefix.
                    currListItem = currWeb.GetListItem(itemUrl);
                    if (currListItem != null)
                    {
                        // GetElementsByTagName finds matching elements at any depth below
                        // updateXml, not only direct children.
                        XmlNodeList metadataNodeList = updateXml.GetElementsByTagName(ResourceStrings.FieldElementName());
                        SPRegionalSettings regionalSettings = currWeb.RegionalSettings;
                        SPTimeZone timeZone = regionalSettings.TimeZone;
                        SPList list = currListItem.ParentList;
                        SPFieldCollection fields = list.Fields;

                        if ((metadataNodeList != null) && (fields != null))
                        {
                            foreach (XmlNode fieldNode in metadataNodeList)
                            {
                                try
                                {
                                    // A node without the name attribute throws here, and the empty
                                    // catch at the end of the loop skips that node.
                                    String displayName = fieldNode.Attributes[ResourceStrings.FieldNameAttribute()].Value;
                                    String fieldValue = fieldNode.InnerText;

                                    //Convert date value from local time to universal time and copy to 
                                    DateTime dateTimeValue = DateTime.MinValue;

                                    try
                                    {
                                        // The attribute must be an internal field name. An unknown
                                        // name makes this lookup throw, and the catch below then
                                        // assigns the raw text under the same name; if that also
                                        // throws, the outer empty catch drops the node.
                                        SPField field = fields.GetFieldByInternalName(displayName);

                                        if (field.Type == SPFieldType.DateTime)
                                        {
                                            try
                                            {
                                                dateTimeValue = DateTime.MinValue;
                                                // AssumeUniversal with AdjustToUniversal reads text
                                                // without an offset as UTC and yields a UTC value.
                                                // Example: "10:00" on a web two hours ahead of UTC
                                                // is stored as 12:00. Text that does not parse is
                                                // assigned unchanged, leaving SharePoint to
                                                // interpret it.
                                                if (DateTime.TryParse(fieldValue, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal, out dateTimeValue))
                                                {
                                                    dateTimeValue = timeZone.UTCToLocalTime(dateTimeValue);
                                                    currListItem[displayName] = dateTimeValue;
                                                }
                                                else
                                                    currListItem[displayName] = fieldValue;
                                            }
                                            catch (Exception) { currListItem[displayName] = fieldValue; }
                                        }
                                        else
                                            currListItem[displayName] = fieldValue;
                                    }
                                    catch (Exception) { currListItem[displayName] = fieldValue; }
                                }
                                catch (Exception) { }
                            }
                            // Saves once after all nodes. SystemUpdate keeps Modified and Editor
                            // and adds no version; Update does both.
                            if (doesVersionSupressRequired)
                                currListItem.SystemUpdate();
                            else
                                currListItem.Update();
                        }
                    }
                }
                catch (Exception updateItemException)
                {
                    throw new SoapException(ResourceStrings.UpdateListItemErrorPrefix() + updateItemException.Message, SoapException.ClientFaultCode);
                }
                finally
                {
                    currListItem = null;
                }
            }
        }

        /// <summary>
        /// Creates an item when itemUrl is empty, or loads the item at itemUrl, then applies XML
        /// field values and optional system metadata, and returns the item's Url. Dates and users
        /// follow the same rules as UpdateSystemMetadata, and the save call depends on
        /// SuppressVersion, UpdateType and doesVersionSupressRequired. With both inputs null, the
        /// method returns itemUrl unchanged without touching SharePoint.
        /// </summary>
        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public String AddOrUpdateListItem(String listUrl, String folderUrl, String itemUrl, Boolean doesVersionSupressRequired, XmlElement updateXml, SPMetadataUpdateDetails details)
        {
            SPWeb currWeb = SPContext.Current.Web;
            SPListItem currListItem = null;
            SPList list = null;
            SPRegionalSettings regionalSettings = null;
            SPTimeZone timeZone = null;
            if (updateXml != null || details != null)
            {
                try
                {
                    if (currWeb != null)
                    {
                        regionalSettings = currWeb.RegionalSettings;
                        timeZone = regionalSettings.TimeZone;
                        // Only Created and Modified are converted from UTC here; this method never
                        // handles DiscussionLastUpdated.
                        if (details != null)
                        {
                            //convert LocalTime for List Item into UTCTime as per local time zone. 
                            if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                            {
                                if (details.CreatedKind == SPSystemDateTimeKind.Utc && ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated))
                                {
                                    // Example: MinValue becomes DateTime.Now, and any other UTC
                                    // value is moved into the web's time zone and stored back into
                                    // details.
                                    try { details.Created = (details.Created.CompareTo(DateTime.MinValue) != 0) ? timeZone.UTCToLocalTime(details.Created) : DateTime.Now; }
                                    catch (Exception) { details.Created = DateTime.Now; }
                                }
                                if (details.ModifiedKind == SPSystemDateTimeKind.Utc && ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified))
                                {
                                    try { details.Modified = (details.Modified.CompareTo(DateTime.MinValue) != 0) ? timeZone.UTCToLocalTime(details.Modified) : DateTime.Now; }
                                    catch (Exception) { details.Modified = DateTime.Now; }
                                }
                            }
                        }
                        try
                        {
					        // An empty itemUrl means a new file-type item added under folderUrl in
					        // the list at listUrl; a missing list becomes an ApplicationException,
					        // which is reported below with both error prefixes.
					        if (String.IsNullOrEmpty(itemUrl))
					        {
					            list = currWeb.GetList(listUrl);
					            if (list != null)
					                currListItem = list.AddItem(folderUrl,SPFileSystemObjectType.File);
					            else
					                throw new ApplicationException(ResourceStrings.ListNotFoundMessage());
					        }
					        else
					        {
					            // An existing item is loaded by URL, and its list is taken from
					            // the item so the field lookups below use that list.
					            currListItem = currWeb.GetListItem(itemUrl);
					            list = currListItem.ParentList;
					        }
					        
					        if (currListItem != null)
					        {
					            SPUser createdBy = currWeb.CurrentUser,
					                   modifiedBy = currWeb.CurrentUser;
					            DateTime created = System.DateTime.Now,
					                     modified = System.DateTime.Now;
					            Int32 userCreatedBy = -1,
					                  userModifiedBy = -1;
					            // Tracks whether anything was assigned; when details are present
					            // and UpdateType is not UpdateNone, the final save runs only if
					            // this is true.
					            Boolean isMetadataUpdated = false;
					
					            if (updateXml != null)
					            {
					                // Same parsing as UpdateListItem, except that every successful
					                // or fallback assignment sets isMetadataUpdated.
					                XmlNodeList metadataNodeList = updateXml.GetElementsByTagName(ResourceStrings.FieldElementName());
					                SPFieldCollection fields = list.Fields;
					              
					                if ((metadataNodeList != null) && (fields != null))
					                {
					                    foreach (XmlNode fieldNode in metadataNodeList)
					                    {
					                        try
					                        {
					                            String displayName = fieldNode.Attributes[ResourceStrings.FieldNameAttribute()].Value;
					                            String fieldValue = fieldNode.InnerText;
					
					                            DateTime dateTimeValue = DateTime.MinValue;
					
					                            try
					                            {
					                                SPField field = fields.GetFieldByInternalName(displayName);
					
					                                if (field.Type == SPFieldType.DateTime)
					                                {
					                                    try
					                                    {
					                                        dateTimeValue = DateTime.MinValue;
					                                        if (DateTime.TryParse(fieldValue, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal, out dateTimeValue))
					                                        {
					                                            isMetadataUpdated = true;
					                                            dateTimeValue = timeZone.UTCToLocalTime(dateTimeValue);
					                                            currListItem[displayName] = dateTimeValue;
					                                        }
					                                        else
					                                        {
					                                            isMetadataUpdated = true;
					                                            currListItem[displayName] = fieldValue;
					                                        }
					                                    }
					                                    catch (Exception) { isMetadataUpdated = true; currListItem[displayName] = fieldValue; }
					                                }
					                                else
					                                {
					                                    isMetadataUpdated = true;
					                                    currListItem[displayName] = fieldValue;
					                                }
					                            }
					                            catch (Exception)
					                            {
					                                isMetadataUpdated = true;
					                                currListItem[displayName] = fieldValue;
					                            }
					                        }
					                        catch (Exception) { }
					                    }
					                }
					            }
					
					            if (details != null)
					            {
                                    // For an existing item receiving an approval change without
                                    // version suppression, the XML values are saved first and the
                                    // item reloaded, so the steps below work on a freshly read
                                    // copy.
                                    if ((!details.SuppressVersion) && !string.IsNullOrEmpty(itemUrl) && ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus))
					                {
					                    currListItem.Update();  // Save all the metadata before the unpublish takes place.
					                    currListItem = currWeb.GetListItem(itemUrl);
					                }
					                if (details.SuppressVersion && !string.IsNullOrEmpty(itemUrl))
					                {
					                    try
					                    {
					                        // Runs only when unsafe updates are allowed, the item
					                        // has no moderation information and the list has
					                        // moderation turned off.
					                        if (details.AllowUnsafeUpdates && (currListItem.ModerationInformation == null) && !list.EnableModeration)
					                        {
					                            // Writes 3 to the publish-level field and saves with
					                            // SystemUpdate, then sets the field to 0 in memory
					                            // so the final save includes that value.
					                            currListItem[ResourceStrings.PublishLevelFieldName()] = 3;
					                            currListItem.SystemUpdate();
					                            currListItem[ResourceStrings.PublishLevelFieldName()] = 0;
					                            isMetadataUpdated = true;
					                        }
					                    }
					                    catch (Exception autoPublishExp)
					                    {
					                        // The item is cleared and a fault raised;
					                        // AllowUnsafeUpdates selects which of the two prefixes
					                        // is used.
					                        currListItem = null;
					                        if (details.AllowUnsafeUpdates)
					                            throw new SoapException(ResourceStrings.AutoPublishUnsafeErrorPrefix() + autoPublishExp.Message, SoapException.ClientFaultCode);
					                        else
					                            throw new SoapException(ResourceStrings.AutoPublishErrorPrefix() + autoPublishExp.Message, SoapException.ClientFaultCode);
					                    }
					                }
					                
					                if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
					                {
					                    try
					                    {
					                        if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
					                        {
					                            // MinValue again maps to now, covering kinds that
					                            // were not converted above.
					                            created = (details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Created;
					                            currListItem[ResourceStrings.CreatedFieldName()] = created;
					                            isMetadataUpdated = true;
					                        }
					                        if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
					                        {
					                            modified = (details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Modified;
					                            currListItem[ResourceStrings.ModifiedFieldName()] = modified;
					                            isMetadataUpdated = true;
					                        }
					                    }
					                    catch (Exception updDatesExp)
					                    {
					                        throw new SoapException(ResourceStrings.UpdateSystemDatesErrorPrefix() + updDatesExp.Message, SoapException.ClientFaultCode);
					                    }
					                }
					                if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers)
					                {
					                    try
					                    {
					                        // User resolution works as in UpdateSystemMetadata: a
					                        // numeric ID goes through AllUsers.GetByID, anything
					                        // else or any failure falls back to the current user,
					                        // and the finally block writes the result.
					                        if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
					                        {
					                            try
					                            {
					                                if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
					                                {
					                                    if (details.CreatedBy != null)
					                                        this.PerformUserConversion(details.CreatedBy, out userCreatedBy);
					
					                                    if (userCreatedBy != -1)
					                                        createdBy = currWeb.AllUsers.GetByID(userCreatedBy);
					                                    else
					                                        createdBy = currWeb.CurrentUser;
					                                }
					                                else
					                                {
					                                    createdBy = currWeb.CurrentUser;
					                                }
					                            }
					                            catch (Exception)
					                            {
					                                createdBy = currWeb.CurrentUser;
					                            }
					                            finally
					                            {
					                                currListItem[ResourceStrings.CreatedByFieldName()] = createdBy;
					                                isMetadataUpdated = true;
					                            }
					                        }
					                        if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
					                        {
					                            try
					                            {
					                                if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
					                                {
					                                    if (details.ModifiedBy != null)
					                                        this.PerformUserConversion(details.ModifiedBy, out userModifiedBy);
					
					                                    if (userModifiedBy != -1)
					                                        modifiedBy = currWeb.AllUsers.GetByID(userModifiedBy);
					                                    else
					                                        modifiedBy = currWeb.CurrentUser;
					                                }
					                                else
					                                {
					                                    modifiedBy = currWeb.CurrentUser;
					                                }
					                            }
					                            catch (Exception)
					                            {
					                                modifiedBy = currWeb.CurrentUser;
					                            }
					                            finally
					                            {
					                                currListItem[ResourceStrings.ModifiedByFieldName()] = modifiedBy;
					                                isMetadataUpdated = true;
					                            }
					                        }
					                    }
					                    catch (Exception updUsersExp)
					                    {
					                        throw new SoapException(ResourceStrings.UpdateSystemUsersErrorPrefix() + updUsersExp.Message, SoapException.ClientFaultCode);
					                    }
					                }
					                // With an approval change, the comment and status are set in
					                // memory and saved by the final Update below.
					                if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
					                {
					                    if (currListItem.ModerationInformation != null)
					                    {
					                        currListItem.ModerationInformation.Comment = details.Comment;
					                        currListItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
					                        isMetadataUpdated = true;
					                    }
					                }
					                else if ((list.EnableModeration) && (details.SuppressVersion))
					                {
					                    try
					                    {
					                        if (currListItem.ModerationInformation != null)
					                        {
					                            String moderationComment = currListItem.ModerationInformation.Comment;
					                            SPModerationStatusType moderationStatus = currListItem.ModerationInformation.Status;
					                            currListItem.ModerationInformation.Comment = moderationComment;
					                            currListItem.ModerationInformation.Status = moderationStatus;
					                            isMetadataUpdated = true;
					                        }
					                    }
					                    catch (Exception) { }
					                }
					            }
					            // Final save. No details, or UpdateType exactly 1 (UpdateNone),
					            // saves with SystemUpdate or Update per
					            // doesVersionSupressRequired. Any other UpdateType saves with
					            // Update only if something was assigned, so a request that changed
					            // nothing returns the incoming itemUrl, which is empty for a new
					            // item.
					            if (details == null || details.UpdateType == SPMetadataUpdateType.UpdateNone)
					            {
					                if (doesVersionSupressRequired)
					                    currListItem.SystemUpdate();
					                else
					                    currListItem.Update();
					                // Returning the item's Url tells a caller that passed an empty
					                // itemUrl where the new item was created.
					                itemUrl = currListItem.Url;
					            }
					            else if (isMetadataUpdated)
					            {
					                currListItem.Update();
					                itemUrl = currListItem.Url;
					            }
					        }
					        else
					        {
					            throw new ApplicationException(ResourceStrings.ListItemNotFoundMessage());
					        }
					    }
                        catch (Exception updateItemException)
                        {
                            // Inner faults are wrapped again by the outer catch below, so a
                            // failure reaches the caller with the list-item-metadata prefix inside
                            // the save-list-item prefix.
                            throw new SoapException(ResourceStrings.ListItemMetadataErrorPrefix() + updateItemException.Message, SoapException.ClientFaultCode);
                        }
                        finally
                        {
                            list = null;
                            currListItem = null;
                        }
					}
                }
                catch (Exception updateItemException)
                {
                    throw new SoapException(ResourceStrings.SaveListItemErrorPrefix() + updateItemException.Message, SoapException.ClientFaultCode);
                }
                finally
                {
                    currListItem = null;
                }
            }
            return itemUrl;
        }

        /// <summary>
        /// Same field-by-field XML update as UpdateListItem, but the item is found by list URL and
        /// numeric ID. Regional settings are read before the try, so a failure there is not wrapped
        /// with the update prefix.
        /// </summary>
        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public void UpdateListItemByID(string url, Int32 ID, Boolean doesVersionSupressRequired, XmlElement updateXml)
        {
            SPWeb currWeb = SPContext.Current.Web;
            if (updateXml != null)
            {
                SPList list = null;
                SPListItem currListItem = null;
                SPRegionalSettings regionalSettings = currWeb.RegionalSettings;
                SPTimeZone timeZone = regionalSettings.TimeZone;
                try
                {
                    list = currWeb.GetList(url);
                    // A missing list or ID throws from these lookups and is reported with the
                    // update-list-item prefix.
                    currListItem = list.GetItemById(ID);
                    if (currListItem != null)
                    {
                        XmlNodeList metadataNodeList = updateXml.GetElementsByTagName(ResourceStrings.FieldElementName());
                        SPFieldCollection fields = list.Fields;

                        if ((metadataNodeList != null) && (fields != null))
                        {
                            foreach (XmlNode fieldNode in metadataNodeList)
                            {
                                try
                                {
                                    String displayName = fieldNode.Attributes[ResourceStrings.FieldNameAttribute()].Value;
                                    String fieldValue = fieldNode.InnerText;

                                    //Convert date value from local time to universal time and copy to 
                                    DateTime dateTimeValue = DateTime.MinValue;

                                    try
                                    {
                                        SPField field = fields.GetFieldByInternalName(displayName);

                                        if (field.Type == SPFieldType.DateTime)
                                        {
                                            try
                                            {
                                                dateTimeValue = DateTime.MinValue;
                                                if (DateTime.TryParse(fieldValue, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal, out dateTimeValue))
                                                {
                                                    dateTimeValue = timeZone.UTCToLocalTime(dateTimeValue);
                                                    // The converted local-time value is what gets
                                                    // stored; see UpdateListItem for the worked
                                                    // conversion.
                                                    currListItem[displayName] = dateTimeValue;
                                                }
                                                else
                                                    currListItem[displayName] = fieldValue;
                                            }
                                            catch (Exception) { currListItem[displayName] = fieldValue; }
                                        }
                                        else
                                            currListItem[displayName] = fieldValue;
                                    }
                                    catch (Exception) { currListItem[displayName] = fieldValue; }
                                }
                                catch (Exception) { }
                            }
                            // The save mode is chosen the same way as in UpdateListItem.
                            if (doesVersionSupressRequired)
                                currListItem.SystemUpdate();
                            else
                                currListItem.Update();
                        }
                    }
                }
                catch (Exception updateItemException)
                {
                    throw new SoapException(ResourceStrings.UpdateListItemErrorPrefix() + updateItemException.Message, SoapException.ClientFaultCode);
                }
                finally
                {
                    currListItem = null;
                }
            }
        }

        /// <summary>
        /// Adds an item or folder carrying a caller-chosen ID and title. The list's ID field is
        /// made writable and the list saved, the item is added with the requested ID, then the
        /// field is marked read-only again and the list saved once more.
        /// </summary>
        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public void AddItem(String listUrl, String folderURL, Int32 id, String title, Boolean isFolder)
        {
            SPWeb currWeb = SPContext.Current.Web;
            SPList list = null;
            if (currWeb != null)
            {
                try
                {
                    list = currWeb.GetList(listUrl);
                    // isFolder picks Folder instead of File as the object type passed to Items.Add
                    // under folderURL.
                    SPFileSystemObjectType folderType = SPFileSystemObjectType.File;
                    if (isFolder)
                        folderType = SPFileSystemObjectType.Folder;
                    // The ID field's read-only flag is turned off and saved with the list before
                    // the item is added, so the assignment to ID below is accepted.
                    list.Fields[SPBuiltInFieldId.ID].ReadOnlyField = false;
                    list.Update();

                    SPListItem item = list.Items.Add(folderURL, folderType);
                    item[SPBuiltInFieldId.ID] = id;
                    item[ResourceStrings.TitleFieldName()] = title;
                    item.Update();

                    // Restored only after the item saved; an exception earlier goes straight to
                    // the catch and skips these two lines.
                    list.Fields[SPBuiltInFieldId.ID].ReadOnlyField = true;
                    list.Update();
                }
                catch (Exception ex)
                {
                    throw new SoapException(ex.Message, SoapException.ClientFaultCode);
                }
                finally
                {
                    list = null;
                }
            }
        }

        /// <summary>
        /// Adds an attachment to the item at itemUrl and saves with SystemUpdate, so Modified and
        /// Editor keep their values. A null web, item or attachment collection makes the call do
        /// nothing.
        /// </summary>
        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public void AddAttachment(String itemUrl, String fileName, Byte[] content)
        {
            SPWeb currWeb = SPContext.Current.Web;
            SPListItem currListItem = null;
            SPAttachmentCollection attachmentCollection = null;
            if (currWeb != null)
            {
                try
                {
                    currListItem = currWeb.GetListItem(itemUrl);
                    if (currListItem != null)
                    {
                        attachmentCollection = currListItem.Attachments;
                        if (attachmentCollection != null)
                        {
                            // The file name and byte content are passed to SharePoint unchanged,
                            // and any rejection comes back as a fault with the bare exception
                            // message.
                            attachmentCollection.Add(fileName, content);
                            currListItem.SystemUpdate();
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw new SoapException(ex.Message, SoapException.ClientFaultCode);
                }
            }
        }

        /// <summary>
        /// Removes the named attachment and saves with SystemUpdate; a null web or item makes it a
        /// no-op, and failures become faults with the bare message.
        /// </summary>
        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public void RemoveAttachment(String itemUrl, String fileName)
        {
            SPWeb currWeb = SPContext.Current.Web;
            SPListItem currListItem = null;
            SPAttachmentCollection attachmentCollection = null;
            if (currWeb != null)
            {
                try
                {
                    currListItem = currWeb.GetListItem(itemUrl);
                    if (currListItem != null)
                    {
                        attachmentCollection = currListItem.Attachments;
                        if (attachmentCollection != null)
                        {
                            attachmentCollection.Delete(fileName);
                            currListItem.SystemUpdate();
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw new SoapException(ex.Message, SoapException.ClientFaultCode);
                }
            }
        }

        /// <summary>
        /// Updates only system metadata on an existing item found by URL, after the updater header
        /// check with details.UpdateType as the requested type. Dates, users and approval are
        /// handled as in AddOrUpdateListItem, and DiscussionLastUpdated is supported on discussion
        /// boards. The save mode depends on SuppressVersion and UpdateType.
        /// </summary>
        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public void UpdateListItemSystemMetadata(String itemUrl, SPMetadataUpdateDetails details)
        {
            SPWeb currWeb = SPContext.Current.Web;
            SPList list = null;
            SPListItem currListItem = null;
            SPRegionalSettings regionalSettings = null;
            SPTimeZone timeZone = null;
            if (this.VerifyUpdaterHeader((int)details.UpdateType, 1, 31) && (currWeb != null))
            {
                // The UTC conversion matches UpdateSystemMetadata, including the
                // DiscussionLastUpdated date.
                if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                {
                    regionalSettings = currWeb.RegionalSettings;
                    timeZone = regionalSettings.TimeZone;
                    if (details.CreatedKind == SPSystemDateTimeKind.Utc && ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated))
                    {
                        try { details.Created = (details.Created.CompareTo(DateTime.MinValue) != 0) ? timeZone.UTCToLocalTime(details.Created) : DateTime.Now; }
                        catch (Exception) { details.Created = DateTime.Now; }
                    }
                    if (details.ModifiedKind == SPSystemDateTimeKind.Utc && ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified))
                    {
                        try { details.Modified = (details.Modified.CompareTo(DateTime.MinValue) != 0) ? timeZone.UTCToLocalTime(details.Modified) : DateTime.Now; }
                        catch (Exception) { details.Modified = DateTime.Now; }
                    }
                    if (details.DiscussionLastUpdatedKind == SPSystemDateTimeKind.Utc && ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated))
                    {
                        try { details.DiscussionLastUpdated = (details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) != 0) ? timeZone.UTCToLocalTime(details.DiscussionLastUpdated) : DateTime.Now; }
                        catch (Exception) { details.DiscussionLastUpdated = DateTime.Now; }
                    }
                }

                try
                {
                    currListItem = currWeb.GetListItem(itemUrl);
                    // ParentList is read before the null check, so a missing item fails here and
                    // is reported with the list-item-metadata prefix.
                    list = currListItem.ParentList;
                    if (currListItem != null)
                    {
                        SPUser createdBy = currWeb.CurrentUser,
                               modifiedBy = currWeb.CurrentUser;
                        DateTime created = System.DateTime.Now,
                                 modified = System.DateTime.Now,
                                 discussionLastUpdated = System.DateTime.Now;
                        Int32 userCreatedBy = -1,
                              userModifiedBy = -1;
                        Boolean isMetadataUpdated = false;

                        // The publish-level write works as in AddOrUpdateListItem, but a failure
                        // is raised as an ApplicationException, which the outer catch wraps into
                        // the fault.
                        if (details.SuppressVersion)
                        {
                            try
                            {
                                if (details.AllowUnsafeUpdates && (currListItem.ModerationInformation == null) && !list.EnableModeration)
                                {
                                    currListItem[ResourceStrings.PublishLevelFieldName()] = 3;
                                    currListItem.SystemUpdate();
                                    currListItem[ResourceStrings.PublishLevelFieldName()] = 0;
                                    isMetadataUpdated = true;
                                }
                            }
                            catch (Exception autoPublishExp)
                            {
                                currListItem = null;
                                throw new ApplicationException(ResourceStrings.AutoPublishErrorPrefix() + autoPublishExp.Message);
                            }
                        }
                        if (currListItem != null)
                        {
                            if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                            {
                                try
                                {
                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                    {
                                        created = (details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Created;
                                        currListItem[ResourceStrings.CreatedFieldName()] = created;
                                        isMetadataUpdated = true;
                                    }
                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                    {
                                        modified = (details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Modified;
                                        currListItem[ResourceStrings.ModifiedFieldName()] = modified;
                                        isMetadataUpdated = true;
                                    }
                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
                                    {
                                        discussionLastUpdated = (details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.DiscussionLastUpdated;
                                        // The discussion date is written only when the item's list
                                        // is a discussion board.
                                        if (list.BaseTemplate == SPListTemplateType.DiscussionBoard)
                                        {
                                            currListItem[ResourceStrings.DiscussionLastUpdatedFieldName()] = discussionLastUpdated;
                                            isMetadataUpdated = true;
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    throw new SoapException(ResourceStrings.UpdateSystemDatesErrorPrefix() + ex.Message, SoapException.ClientFaultCode);
                                }
                            }
                            if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers)
                            {
                                try
                                {
                                    // User resolution falls back to the current user on a
                                    // non-numeric value or any lookup error, and the finally block
                                    // always writes the chosen user.
                                    if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                                    {
                                        try
                                        {
                                            if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                                            {
                                                if (details.CreatedBy != null)
                                                    this.PerformUserConversion(details.CreatedBy, out userCreatedBy);

                                                if (userCreatedBy != -1)
                                                    createdBy = currWeb.AllUsers.GetByID(userCreatedBy);
                                                else
                                                    createdBy = currWeb.CurrentUser;
                                            }
                                            else
                                            {
                                                createdBy = currWeb.CurrentUser;
                                            }
                                        }
                                        catch (Exception)
                                        {
                                            createdBy = currWeb.CurrentUser;
                                        }
                                        finally
                                        {
                                            currListItem[ResourceStrings.CreatedByFieldName()] = createdBy;
                                            isMetadataUpdated = true;
                                        }
                                    }
                                    if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                    {
                                        try
                                        {
                                            if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                            {
                                                if (details.ModifiedBy != null)
                                                    this.PerformUserConversion(details.ModifiedBy, out userModifiedBy);

                                                if (userModifiedBy != -1)
                                                    modifiedBy = currWeb.AllUsers.GetByID(userModifiedBy);
                                                else
                                                    modifiedBy = currWeb.CurrentUser;
                                            }
                                            else
                                            {
                                                modifiedBy = currWeb.CurrentUser;
                                            }
                                        }
                                        catch (Exception)
                                        {
                                            modifiedBy = currWeb.CurrentUser;
                                        }
                                        finally
                                        {
                                            currListItem[ResourceStrings.ModifiedByFieldName()] = modifiedBy;
                                            isMetadataUpdated = true;
                                        }
                                    }
                                }
                                catch (Exception updUsersExp)
                                {
                                    throw new SoapException(ResourceStrings.UpdateSystemUsersErrorPrefix() + updUsersExp.Message, SoapException.ClientFaultCode);
                                }
                            }
                            if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
                            {
                                if (currListItem.ModerationInformation != null)
                                {
                                    currListItem.ModerationInformation.Comment = details.Comment;
                                    currListItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                    isMetadataUpdated = true;
                                }
                            }
                            else if ((list.EnableModeration) && (details.SuppressVersion))
                            {
                                try
                                {
                                    if (currListItem.ModerationInformation != null)
                                    {
                                        String moderationComment = currListItem.ModerationInformation.Comment;
                                        SPModerationStatusType moderationStatus = currListItem.ModerationInformation.Status;
                                        currListItem.ModerationInformation.Comment = moderationComment;
                                        currListItem.ModerationInformation.Status = moderationStatus;
                                        isMetadataUpdated = true;
                                    }
                                }
                                catch (Exception) { }
                            }
                            // Save mode: without SuppressVersion, Update stamps Modified and
                            // Editor and may add a version; with it, UpdateType 1 uses
                            // SystemUpdate and any other type uses UpdateOverwriteVersion, keeping
                            // the written dates and users in the current version.
                            if (isMetadataUpdated)
                            {
                                if (!details.SuppressVersion)
                                {
                                    currListItem.Update();
                                }
                                else
                                {
                                    if (details.UpdateType == SPMetadataUpdateType.UpdateNone)
                                    {
                                        currListItem.SystemUpdate();
                                    }
                                    else
                                    {
                                        currListItem.UpdateOverwriteVersion();
                                    }
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw new SoapException(ResourceStrings.ListItemMetadataErrorPrefix() + ex.Message, SoapException.ClientFaultCode);
                }
                finally
                {
                    list = null;
                    currListItem = null;
                }
            }
        }

        /// <summary>
        /// Finds a group in the user profile service whose display name equals accountName,
        /// ignoring case, and returns its SourceReference; returns an empty string when nothing
        /// matches.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public String GetADsPath(String accountName)
        {
            String adsPath = String.Empty;
            if (this.VerifyFetcherHeader())
            {
                ProfileSearchManager searchManager = null;
                ProfileBase[] profileResult = null;
                try
                {
                    searchManager = Microsoft.Office.Server.UserProfiles.ProfileSearchManager.GetProfileSearchManager(SPServiceContext.Current);
                    if (searchManager != null)
                    {
                        // The search term is trimmed but the comparison below uses the untrimmed
                        // accountName, so surrounding spaces in the argument prevent a match.
                        profileResult = searchManager.Search(new String[] { accountName.Trim() }, ProfileSearchFlags.Group);
                        if (profileResult != null)
                        {
                            foreach (ProfileBase result in profileResult)
                            {
                                // The cast to MemberGroup sits outside the inner try, so a result
                                // of another type aborts the search with the ADs-path fault.
                                MemberGroup member = (MemberGroup)result;
                                try
                                {
                                    if (String.Equals(accountName, member.DisplayName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        adsPath = member.SourceReference;
                                        // The first matching group wins; errors reading a single
                                        // result are ignored and the scan continues.
                                        break;
                                    }
                                }
                                catch { }
                            }
                        }
                    }
                }
                catch (Exception adsPathExcep)
                {
                    throw new SoapException(ResourceStrings.ADsPathErrorPrefix() + adsPathExcep.Message, SoapException.ClientFaultCode);
                }
            }
            return adsPath;
        }



        /// <summary>
        /// Lists all audiences from the audience manager as name and Guid string pairs; an audience
        /// that fails to convert is left out, while a failure to reach the manager becomes a fault.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public List<SPGlobalAudience> GetGlobalAudiences()
        {
            List<SPGlobalAudience> audiences = new List<SPGlobalAudience>();
            if (this.VerifyFetcherHeader())
            {
                try
                {
                    AudienceManager manager = new AudienceManager();
                    AudienceCollection globalAudiences = manager.Audiences;

                    foreach (Audience globalAudience in globalAudiences)
                    {
                        try
                        {
                            audiences.Add(new SPGlobalAudience(globalAudience.AudienceName, globalAudience.AudienceID.ToString()));
                        }
                        catch (Exception) { }
                    }
                }
                catch (Exception audienceExcep)
                {
                    throw new SoapException(ResourceStrings.GlobalAudiencesErrorPrefix() + audienceExcep.Message, SoapException.ClientFaultCode);
                }
            }
            return audiences;
        }

        /// <summary>
        /// Checks in a checked-out file at itemUrl with OverwriteCheckIn, which replaces the
        /// current version instead of adding one. Returns false only when there is no context web.
        /// </summary>
        [WebMethod]
        public Boolean OverwriteCheckIn(String itemUrl, String comments)
        {
            Boolean returnValue = false;
            SPWeb currWeb = SPContext.Current.Web;
            SPFile file = null;
            try
            {
                if (currWeb != null)
                {
                    file = currWeb.GetFile(itemUrl);
                    if (file != null)
                    {
                        // A file that is not checked out, or a missing file, throws a
                        // SoapException; the catch below wraps it again with the same message.
                        if (file.CheckOutType != SPFile.SPCheckOutType.None)
                        {
                            file.CheckIn(comments, SPCheckinType.OverwriteCheckIn);
                            returnValue = true;
                        }
                        else
                        {
                            throw new SoapException(ResourceStrings.FileNotCheckedOutMessage(), SoapException.ClientFaultCode);
                        }
                    }
                    else
                    {
                        throw new SoapException(ResourceStrings.FileNotFoundMessage(), SoapException.ClientFaultCode);
                    }
                }
            }
            catch (Exception confValExcep)
            {
                throw new SoapException(confValExcep.Message, SoapException.ClientFaultCode);
            }
            finally
            {
                currWeb = null;
                file = null;
            }
            return returnValue;
        }

        /// <summary>
        /// Encodes a single identifier value the way Business Connectivity Services expects;
        /// GetLobRecordByID decodes strings of this form.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public String GetEncodedPropertyID(String propertyID)
        {
            return EntityInstanceIdEncoder.EncodeEntityInstanceId(new Object[] { propertyID });
        }

        /// <summary>
        /// Returns the names of the default finder filters for the external entity behind a
        /// business data field. The site is opened from url, the field is read from the list with
        /// listGuid, and the entity is resolved through the BDC metadata catalog. Errors are
        /// collected into one message and thrown only after the site and web are disposed.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public List<String> GetBdcFilters(String url, Guid listGuid, String fieldName)
        {
            List<String> filters = new List<String>();
            String errorMessage = string.Empty;
            using (SPSite site = new SPSite(url))
            {
                try
                {
                    using (SPWeb web = site.OpenWeb())
                    {
                        try
                        {
                            BdcService service = new BdcService();
                            SPServiceContext serviceContext = SPServiceContext.GetContext(site);
                            DatabaseBackedMetadataCatalog catalog = null;

                            catalog = service.GetDatabaseBackedMetadataCatalog(serviceContext);
                            // The field must be a SPBusinessDataField; any other field type makes
                            // the cast throw, which is reported with the BDC-filters prefix.
                            SPList list = web.Lists[listGuid];
                            SPField field = list.Fields.GetFieldByInternalName(fieldName);
                            SPBusinessDataField busDataField = (SPBusinessDataField)field;

                            INamedLobSystemDictionary lobSystems = null;
                            ILobSystem lobSystemMetadata = null;
                            ILobSystemInstance lobSystemInstanceMetadata = null;
                            IEntity entity = null;

                            try
                            {
                                lobSystems = catalog.GetLobSystems(ResourceStrings.LobSystemNameFilter());
                                // The field's SystemInstanceName is used both as the LOB system
                                // key and as the instance key inside that system.
                                if (lobSystems != null && lobSystems.Count > 0 && lobSystems.ContainsKey(busDataField.SystemInstanceName))
                                {
                                    lobSystemMetadata = lobSystems[busDataField.SystemInstanceName];
                                    lobSystemInstanceMetadata = lobSystemMetadata.GetLobSystemInstances()[busDataField.SystemInstanceName];

                                    if (lobSystemInstanceMetadata != null)
                                    {
                                        INamespacedEntityDictionaryDictionary namespacedEntityDictionaryDictionary = lobSystemInstanceMetadata.GetEntities();

                                        // Every namespace is searched, and the last one containing
                                        // the entity name wins if several do.
                                        foreach (INamedEntityDictionary namedEntities in namespacedEntityDictionaryDictionary.Values)
                                        {
                                            if (namedEntities != null && namedEntities.ContainsKey(busDataField.EntityName))
                                            {
                                                entity = namedEntities[busDataField.EntityName];
                                            }
                                        }
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // A catalog lookup error is recorded but not thrown yet; entity
                                // stays null, so an empty filter list is built and the fault is
                                // raised at the end.
                                errorMessage = ex.Message;
                            }

                            IFilterCollection filterCollection = null;
                            if (entity != null)
                            {
                                filterCollection = entity.GetDefaultFinderFilters();
                                if (filterCollection != null && filterCollection.Count > 0)
                                {
                                    foreach (IFilter filter in filterCollection)
                                    {
                                        // Each filter is cast to FilterBase to read its Name; the
                                        // names are returned in the order the collection yields
                                        // them.
                                        FilterBase filterBase = (FilterBase)filter;
                                        filters.Add(filterBase.Name);
                                    }
                                }
                            }
                        }
                        catch (Exception ex1)
                        {
                            errorMessage = ResourceStrings.BdcFiltersErrorPrefix() + ex1.Message + ResourceStrings.ErrorSuffix();
                        }
                    }
                }
                catch (Exception ex2)
                {
                    errorMessage = ResourceStrings.SiteErrorPrefix() + ex2.Message + ResourceStrings.ErrorSuffix();
                }
            }
            // An error recorded at any level becomes a fault, even when some filter names were
            // already collected.
            if (!string.IsNullOrEmpty(errorMessage))
                throw new SoapException(errorMessage, SoapException.ClientFaultCode);

            return filters;
        }

        /// <summary>
        /// Reads one external record by its encoded identifier and returns its key plus the
        /// formatted values of the specific finder view. The entity is resolved as in
        /// GetBdcFilters; the record is found with FindSpecific, re-encoded and compared with the
        /// input, and only a match proceeds to read field values. Every failure is gathered into
        /// one message and thrown after disposal.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public LobSystemDetails GetLobRecordByID(String url, Guid listGuid, String fieldName, String encodedIdentifier)
        {
            LobSystemDetails lobSystemDetails = null;
            String errorMessage = string.Empty;
            try
            {
                using (SPSite site = new SPSite(url))
                {
                    try
                    {
                        using (SPWeb web = site.OpenWeb())
                        {
                            try
                            {
                                BdcService service = new BdcService();
                                SPServiceContext serviceContext = SPServiceContext.GetContext(site);
                                DatabaseBackedMetadataCatalog catalog = null;

                                catalog = service.GetDatabaseBackedMetadataCatalog(serviceContext);
                                SPList list = web.Lists[listGuid];
                                SPField field = list.Fields.GetFieldByInternalName(fieldName);
                                SPBusinessDataField busDataField = (SPBusinessDataField)field;

                                INamedLobSystemDictionary lobSystems = null;
                                ILobSystem lobSystemMetadata = null;
                                ILobSystemInstance lobSystemInstanceMetadata = null;
                                IEntity entity = null;
                                INamespacedEntityDictionaryDictionary namespacedEntityDictionaryDictionary;

                                try
                                {
                                    lobSystems = catalog.GetLobSystems(ResourceStrings.LobSystemNameFilter());

                                    if (lobSystems != null && lobSystems.Count > 0 && lobSystems.ContainsKey(busDataField.SystemInstanceName))
                                    {
                                        lobSystemMetadata = lobSystems[busDataField.SystemInstanceName];
                                        lobSystemInstanceMetadata = lobSystemMetadata.GetLobSystemInstances()[busDataField.SystemInstanceName];

                                        if (lobSystemInstanceMetadata != null)
                                        {
                                            namespacedEntityDictionaryDictionary = lobSystemInstanceMetadata.GetEntities();

                                            foreach (INamedEntityDictionary namedEntities in namespacedEntityDictionaryDictionary.Values)
                                            {
                                                if (namedEntities != null && namedEntities.ContainsKey(busDataField.EntityName))
                                                {
                                                    entity = namedEntities[busDataField.EntityName];
                                                }
                                            }
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    errorMessage = ex.Message;
                                }
                                if (entity != null)
                                {
                                    IEntityInstance instance = null;
                                    Microsoft.BusinessData.Runtime.Identity specificFinderIdentity = null;

                                    try
                                    {
                                        // The input is decoded into identifier values and wrapped
                                        // in an Identity for FindSpecific against the resolved LOB
                                        // system instance.
                                        Object[] instanceIdentifierValues = EntityInstanceIdEncoder.DecodeEntityInstanceId(encodedIdentifier);
                                        specificFinderIdentity = new Microsoft.BusinessData.Runtime.Identity(instanceIdentifierValues);

                                        instance = entity.FindSpecific(specificFinderIdentity, lobSystemInstanceMetadata);
                                    }
                                    catch (Exception ex)
                                    {
                                        errorMessage = ResourceStrings.FindSpecificErrorPrefix() + ex.Message + ResourceStrings.ErrorSuffix();
                                    }
                                    if (instance != null)
                                    {
                                        // Only the first identifier of the entity is used, so for
                                        // an entity with several identifiers the re-encoded key
                                        // holds one value and the comparison below can fail.
                                        IIdentifier identifier = instance.Entity.GetIdentifiers()[0];

                                        String identifierName = identifier.Name;

                                        // A resource prefix and suffix are removed from the
                                        // identifier name only when both are present, and that
                                        // stripped name is used to read the value from the
                                        // instance.
                                        if (identifierName.StartsWith(ResourceStrings.IdentifierNamePrefix()) && identifierName.EndsWith(ResourceStrings.ErrorSuffix()))
                                            identifierName = identifierName.Replace(ResourceStrings.IdentifierNamePrefix(), "").Replace(ResourceStrings.ErrorSuffix(), "");

                                        lobSystemDetails = new LobSystemDetails();
                                        lobSystemDetails.PropertyFieldName = identifierName;
                                        lobSystemDetails.PropertyFieldKey = instance[identifierName].ToString();
                                        lobSystemDetails.EncodedPropertyFieldKey = EntityInstanceIdEncoder.EncodeEntityInstanceId(new Object[] { instance[identifierName] });

                                        // The value is re-encoded and compared with the input,
                                        // ignoring case. On a mismatch the error reports the
                                        // entity's identifier count instead of returning data.
                                        if (String.Equals(lobSystemDetails.EncodedPropertyFieldKey, encodedIdentifier, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            IEntityInstance resultInstance = entity.FindSpecific(instance.GetIdentity(), lobSystemInstanceMetadata);
                                            ICollection<IMethodInstance> methodInstanceCollection = entity.GetMethodInstances(MethodInstanceType.SpecificFinder).Values;

                                            String methodInstanceName = String.Empty;
                                            // Only the first SpecificFinder method instance name
                                            // is taken; its view's fields become the secondary
                                            // values.
                                            foreach (IMethodInstance methodInstance in methodInstanceCollection)
                                            {
                                                methodInstanceName = methodInstance.Name;
                                                break;
                                            }

                                            if (String.IsNullOrEmpty(methodInstanceName))
                                                errorMessage = ResourceStrings.SpecificFinderNotFoundMessage();
                                            else
                                            {
                                                foreach (IField displayField in entity.GetSpecificFinderView(methodInstanceName).Fields)
                                                {
                                                    String bdcValue = String.Empty;
                                                    try
                                                    {
                                                        // Each field is read with GetFormatted and converted
                                                        // to text; a field that fails is left out of
                                                        // SecondaryBdcValues.
                                                        bdcValue = Convert.ToString(resultInstance.GetFormatted(displayField));
                                                        lobSystemDetails.SecondaryBdcValues.Add(new SecondaryBdcDetails(displayField.Name, bdcValue));
                                                    }
                                                    catch { }
                                                }
                                            }
                                        }
                                        else errorMessage = ResourceStrings.IdentifierCountMismatchMessage() + instance.Entity.GetIdentifierCount().ToString();
                                    }
                                    else errorMessage = ResourceStrings.EntityInstanceNotFoundMessage();
                                }
                            }
                            catch (Exception ex1)
                            {
                                errorMessage = ResourceStrings.LobRecordErrorPrefix() + ex1.Message + ResourceStrings.ErrorSuffix();
                            }
                        }
                    }
                    catch (Exception ex2)
                    {
                        errorMessage = ResourceStrings.SiteErrorPrefix() + ex2.Message + ResourceStrings.ErrorSuffix();
                    }
                }
            }
            catch (Exception ex3)
            {
                // Only a failure in the SPSite constructor or its disposal reaches this catch; the
                // inner levels record their errors and throw below.
                throw new SoapException(ex3.Message, SoapException.ClientFaultCode);
            }
            if (!string.IsNullOrEmpty(errorMessage))
                throw new SoapException(errorMessage, SoapException.ClientFaultCode);

            return lobSystemDetails;
        }

        /// <summary>
        /// Lists every external content type in the farm's BDC catalog that passes the resource
        /// name filter. Each entry holds name, namespace, the LOB system's display name and the
        /// fields of the named finder view. A failure at any level stops the scan and is reported
        /// as one fault.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public List<ExternalContentTypeDetails> GetExternalContentTypeInformation()
        {
            string errorMessage = string.Empty;
            List<ExternalContentTypeDetails> ExternalContentTypeInformation = new List<ExternalContentTypeDetails>();
            try
            {
                SPSite site = SPContext.Current.Site;
                try
                {
                    SPServiceContext serviceContext = SPServiceContext.GetContext(site);

                    try
                    {
                        // The BDC service is taken from the local farm, and its catalog is opened
                        // for the context site's service context.
                        BdcService service = SPFarm.Local.Services.GetValue<BdcService>();
                        DatabaseBackedMetadataCatalog catalog = service.GetDatabaseBackedMetadataCatalog(serviceContext);

                        foreach (IEntity entity in catalog.GetEntities(ResourceStrings.LobSystemNameFilter()))
                        {
                            List<String> secondaryFields = new List<String>();
                            // The finder view name comes from resources; an entity without that
                            // view throws, which aborts the whole list and reports the
                            // external-content-type fault.
                            IEnumerable<IField> fields = entity.GetFinderView(ResourceStrings.FinderViewName()).Fields;
                            foreach (IField field in fields)
                            {
                                secondaryFields.Add(field.Name);
                            }

                            ExternalContentTypeDetails details = new ExternalContentTypeDetails(entity.Name, entity.Namespace, entity.GetLobSystem().GetDefaultDisplayName(), secondaryFields);
                            ExternalContentTypeInformation.Add(details);
                        }
                    }
                    catch (Exception ex1)
                    {
                        errorMessage = ResourceStrings.ExternalContentTypeErrorPrefix() + ex1.Message + ResourceStrings.ErrorSuffix();
                    }
                }
                catch (Exception ex2)
                {
                    errorMessage = ResourceStrings.ServiceContextErrorPrefix() + ex2.Message + ResourceStrings.ErrorSuffix();
                }
            }
            catch (Exception ex3)
            {
                errorMessage = ResourceStrings.SiteErrorPrefix() + ex3.Message + ResourceStrings.ErrorSuffix();
            }
            if (!string.IsNullOrEmpty(errorMessage))
                throw new SoapException(errorMessage, SoapException.ClientFaultCode);

            return ExternalContentTypeInformation;
        }

        /// <summary>
        /// Returns the fields of every version of the item at fileUrl as name and value lists,
        /// keeping the label of each version. Errors are reported in errorMessage instead of
        /// thrown, so a partial list can come back with a message.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public List<VersionStack> GetVersions(String fileUrl, out String errorMessage)
        {
            List<VersionStack> versionStack = new List<VersionStack>();
            errorMessage = String.Empty;

            SPSite site = SPContext.Current.Site;
            {
                // The web comes from OpenWeb on the context site and is disposed at the end of the
                // using block; the context site itself is not disposed.
                using (SPWeb currWeb = site.OpenWeb())
                {
                    try
                    {
                        SPListItem currListItem = currWeb.GetListItem(fileUrl);
                        foreach (SPListItemVersion version in currListItem.Versions)
                        {
                            VersionStack stack = new VersionStack();
                            List<StackDictionary> metadataStack = new List<StackDictionary>();
                            try
                            {
                                foreach (SPField field in version.Fields)
                                {
                                    StackDictionary stackDictionary = new StackDictionary();
                                    String value = string.Empty;

                                    // Fields with a null value in that version are left out, so
                                    // versions can list different field sets.
                                    if (version[field.InternalName] != null)
                                    {
                                        if (field.Type == SPFieldType.User)
                                        {
                                            string columnValue = version[field.InternalName].ToString();
                                            if (!string.IsNullOrEmpty(columnValue))
                                            {
                                                SPFieldUser userField = (SPFieldUser)field;
                                                // A user field's stored text is parsed into an
                                                // SPFieldUserValue and reduced to the user's login
                                                // name, so the caller receives a login rather than
                                                // SharePoint's ID-and-name text.
                                                SPFieldUserValue userValue = (SPFieldUserValue)field.GetFieldValue(columnValue);
                                                value = userValue.User.LoginName;
                                            }
                                            else
                                                value = string.Empty;
                                        }
                                        else
                                            value = version[field.InternalName].ToString();
                                        
                                        stackDictionary.fieldName = field.InternalName;
                                        stackDictionary.value = value;
                                        metadataStack.Add(stackDictionary);
                                    }
                                }
                                stack.versionID = version.VersionLabel;
                                stack.metadataTable = metadataStack;
                                versionStack.Add(stack);
                            }
                            catch (Exception ex)
                            {
                                // A failing version is left out of the result, and each such
                                // failure replaces errorMessage, so only the last one is reported.
                                errorMessage = ResourceStrings.VersionMetadataErrorPrefix() + ex.Message + ResourceStrings.ErrorSuffix();
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        errorMessage = ResourceStrings.VersionsErrorPrefix() + ex.Message + ResourceStrings.ErrorSuffix();
                    }
                }
            }

            return versionStack;
        }

        /// <summary>
        /// Reads every alert of the context web into AlertDetail objects for CreateAlerts to
        /// recreate elsewhere. Errors for single alerts are appended to errorMessage with the alert
        /// title; an outer failure replaces the message and can leave the result null.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public List<AlertDetail> GetAlerts(out String errorMessage)
        {
            List<AlertDetail> details = null;
            errorMessage = String.Empty;
            try
            {
                SPWeb web = SPContext.Current.Web;

                details = new List<AlertDetail>();

                foreach (SPAlert alert in web.Alerts)
                {
                    try
                    {
                        AlertDetail detail = new AlertDetail();
                        detail.Title = alert.Title;
                        detail.AlertType = (int)alert.AlertType;
                        // alert.List is dereferenced for every alert, so an alert without a list
                        // fails here and is only reported in errorMessage.
                        detail.ListName = alert.List.Title;
                        if (detail.AlertType == (int)SPAlertType.Item)
                            detail.ItemID = alert.ItemID;
                        // Custom alerts keep their MatchId; all other types keep their dynamic
                        // recipient instead.
                        if (detail.AlertType == (int)SPAlertType.Custom)
                            detail.MatchID = alert.MatchId.ToString();
                        else
                            detail.DynamicRecipients = alert.DynamicRecipient;
                        if (alert.User != null)
                            detail.UserName = alert.User.LoginName;
                        detail.AlertFrequency = (int)alert.AlertFrequency;
                        detail.AlertStatus = (int)alert.Status;
                        detail.AlertTemplate = alert.AlertTemplateName;
                        // AlertTime is copied only for a frequency above 0, matching the check
                        // CreateAlerts makes before parsing it back.
                        if (detail.AlertFrequency > 0)
                            detail.AlertTime = alert.AlertTime.ToString();
                        detail.EventType = (int)alert.EventType;
                        detail.DeliveryChannel = (int)alert.DeliveryChannels;
                        detail.AlwaysNotify = alert.AlwaysNotify;
                        detail.Filter = alert.Filter;
                        details.Add(detail);
                    }
                    catch (Exception ex)
                    {
                        errorMessage = errorMessage + alert.Title + ex.Message + ResourceStrings.LineSeparator();
                    }
                }
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
            }
            return details;
        }

        /// <summary>
        /// Recreates alerts from AlertDetail objects in the context web and returns a list of
        /// errors. Each detail needs its template and user to resolve; existing alerts of that user
        /// with the same title and type are handled by detail.Conflict. Per-alert outcomes go into
        /// status and lookup failures into logMessage.
        /// </summary>
        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public List<String> CreateAlerts(List<AlertDetail> details, out String logMessage, out List<String> status)
        {
            List<String> errorMessage = new List<String>();
            status = new List<String>();
            logMessage = String.Empty;
            try
            {
                SPWeb web = SPContext.Current.Web;
                SPList list = null;
                SPUser user = null;
                // newIDs holds the IDs of alerts created during this call and deletedIDs those
                // removed during it. Later details with the same title and type use them to avoid
                // skipping or deleting alerts this call made.
                List<String> newIDs = new List<String>();
                List<String> deletedIDs = new List<String>();
                foreach (AlertDetail detail in details)
                {
                    try
                    {
                        // A non-empty ListName is looked up by title; an unknown title throws and
                        // is logged under the list prefix in logMessage, skipping the detail.
                        if (!String.IsNullOrEmpty(detail.ListName))
                            list = web.Lists[detail.ListName];
                        else
                            list = null;
                        SPAlert alert = null;
                        try
                        {
                            // Get Alert Template
                            SPAlertTemplateCollection alertTemplateCollection = new SPAlertTemplateCollection(web.Site.WebApplication.WebService);
                            // The template is looked up by name in the web application's template
                            // collection; a missing template is reported in the returned list
                            // rather than thrown.
                            SPAlertTemplate alertTemplate = alertTemplateCollection[detail.AlertTemplate];                            
                            if (alertTemplate != null)
                            {
                                try
                                {
                                    // Get User
                                    if (detail.UserName != null)
                                        user = web.AllUsers[detail.UserName];
                                    else
                                        user = null;
                                    if (user != null)
                                    {
                                        IEnumerable<SPAlert> existingAlerts = from alrt in user.Alerts.Cast<SPAlert>()
                                            where alrt.Title.Equals(detail.Title) && (int)alrt.AlertType == detail.AlertType
                                            select alrt;
                                        // Conflict Resolution for the existing alerts
                                        if (existingAlerts != null && existingAlerts.Count() > 0)
                                        {
                                            // Skip: when the first matching alert was not created
                                            // during this call, the detail is recorded as skipped
                                            // and nothing is added; when it was, the code goes on
                                            // and adds another alert.
                                            if (detail.Conflict == ConflictType.Skip)
                                            {
                                                if (!newIDs.Contains(existingAlerts.First().ID.ToString()))
                                                {
                                                    status.Add(detail.Title + ResourceStrings.AlertSkippedSuffix());
                                                    continue;
                                                }
                                            }
                                            else if (detail.Conflict == ConflictType.Merge)
                                            {
                                                if (!newIDs.Contains(existingAlerts.First().ID.ToString()))
                                                    status.Add(detail.Title + ResourceStrings.AlertMergedSuffix());
                                            }
                                            else
                                            {
                                                // Replace: every matching alert not created and not
                                                // already deleted during this call is deleted, and
                                                // "replaced" is recorded if any was. A delete
                                                // failure moves straight on to the next detail
                                                // without adding an alert.
                                                if (!newIDs.Contains(existingAlerts.First().ID.ToString()))
                                                {
                                                    Boolean itemDeleted = false;
                                                    try
                                                    {
                                                        foreach (SPAlert item in existingAlerts)
                                                        {
                                                            if (!newIDs.Contains(item.ID.ToString()))
                                                            {
                                                                if (!deletedIDs.Contains(item.ID.ToString()))
                                                                {
                                                                    web.Alerts.Delete(item.ID);
                                                                    itemDeleted = true;
                                                                    if(!deletedIDs.Contains(item.ID.ToString()))
                                                                        deletedIDs.Add(item.ID.ToString());
                                                                }
                                                            }
                                                        }
                                                    }
                                                    catch (Exception)
                                                    {
                                                        continue;
                                                    }
                                                    if (itemDeleted)
                                                        status.Add(detail.Title + ResourceStrings.AlertReplacedSuffix());
                                                }
                                            }
                                        }
                                        // alert is always null at this point, so each detail that
                                        // gets here adds a new alert to the web.
                                        if (alert == null)
                                        {
                                            alert = web.Alerts.Add();
                                        }
                                        alert.User = user;
                                        alert.Title = detail.Title;
                                        alert.AlertType = (SPAlertType)detail.AlertType;
                                        // The target is set by type: a list for list alerts, an
                                        // item by ItemID for item alerts, and the MatchID Guid for
                                        // custom alerts. A list or item alert whose list did not
                                        // resolve gets no target.
                                        if (alert.AlertType == SPAlertType.List && list != null)
                                            alert.List = list;
                                        else if (alert.AlertType == SPAlertType.Item && list != null)
                                            alert.Item = list.GetItemById(detail.ItemID);
                                        else if (alert.AlertType == SPAlertType.Custom)
                                            alert.MatchId = new Guid(detail.MatchID);
                                        alert.AlertTemplate = alertTemplate;
                                        alert.AlertFrequency = (SPAlertFrequency)detail.AlertFrequency;
                                        // DynamicRecipient is copied only for alert types numbered
                                        // below 2.
                                        if (detail.AlertType < 2)
                                            alert.DynamicRecipient = detail.DynamicRecipients;
                                        if (detail.AlertFrequency > 0)
                                            alert.AlertTime = DateTime.Parse(detail.AlertTime);
                                        alert.Status = (SPAlertStatus)detail.AlertStatus;
                                        alert.EventType = (SPEventType)detail.EventType;
                                        alert.DeliveryChannels = (SPAlertDeliveryChannels)detail.DeliveryChannel;
                                        alert.AlwaysNotify = detail.AlwaysNotify;
                                        alert.Filter = detail.Filter;
                                        try
                                        {
                                            // Update(false) saves without sending the confirmation
                                            // message to the user. The new ID goes into newIDs so
                                            // that later details with the same title and type do
                                            // not skip or delete this alert.
                                            alert.Update(false);
                                            if (!newIDs.Contains(alert.ID.ToString()))
                                                newIDs.Add(alert.ID.ToString());
                                        }
                                        catch (Exception ex)
                                        {
                                            errorMessage.Add(detail.Title + ResourceStrings.AlertUpdateErrorInfix() + ex.Message + ResourceStrings.ErrorSuffix());
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    errorMessage.Add(detail.Title + ResourceStrings.AlertUserErrorInfix() + ex.Message + ResourceStrings.ErrorSuffix());
                                }
                            }
                            else
                            {
                                errorMessage.Add(detail.Title + ResourceStrings.AlertTemplateNotFoundInfix() + detail.AlertTemplate + ResourceStrings.AlertTemplateNotFoundSuffix());
                            }
                        }
                        catch (Exception ex)
                        {
                            logMessage = logMessage + ResourceStrings.AlertTemplateErrorPrefix() + detail.Title + ResourceStrings.AlertTitleSeparator() + ex.Message + ResourceStrings.LineSeparator();
                        }                     
                    }
                    catch (Exception ex)
                    {
                        logMessage = logMessage + ResourceStrings.AlertListErrorPrefix() + detail.Title + ResourceStrings.AlertTitleSeparator() + ex.Message + ResourceStrings.LineSeparator();
                    }
                }
            }
            catch (Exception ex)
            {
                errorMessage.Add(ResourceStrings.CreateAlertsErrorPrefix() + ex.Message + ResourceStrings.ErrorSuffix());
            }
            return errorMessage;
        }

        /// <summary>
        /// Links the meeting workspace sub-web titled WorkSpaceTitle with an item of the list
        /// listId, and returns the log text from LinkWithEvent. When that log is not empty,
        /// matching entries are deleted from the workspace's meeting series list. Versioning on the
        /// target list is switched off during the work and back on in the finally block if it was
        /// on.
        /// </summary>
        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public String LinkWithMeeting(String WorkSpaceTitle, String listId, int itemId, out String errorMessage)
        {
            errorMessage = String.Empty;
            String errorLog = String.Empty;
            SPWeb workspace = null;
            try
            {
                SPWeb web = SPContext.Current.Web;
                SPQuery query = new SPQuery();
                // The first direct sub-web with exactly this title is used; with no match,
                // workspace stays null and only the versioning toggle happens.
                foreach (SPWeb subweb in web.Webs)
                {
                    if (subweb.Title == WorkSpaceTitle)
                    {
                        workspace = subweb;
                        break;
                    }
                }
                // listId must be a Guid string; a bad value throws and the message comes back in
                // errorMessage.
                SPList list = web.Lists[new Guid(listId)];
                Boolean sealVersion = list.EnableVersioning;
                if (list.EnableVersioning)
                {
                    list.EnableVersioning = false;
                    list.Update();
                }
                try
                {
                if (workspace != null)
                {
                    SPMeeting meeting = SPMeeting.GetMeetingInformation(workspace);
                    if (meeting != null)
                    {
                        errorLog = meeting.LinkWithEvent(web, listId, itemId, ResourceStrings.MeetingLinkFieldName(), ResourceStrings.MeetingCancelFieldName());
                        if (!String.Equals(errorLog, String.Empty))
                        {
                            // When the log holds the instance marker, the digits after the last
                            // separator become the meeting instance ID; otherwise the query uses
                            // -2. Int32.Parse throws on non-numeric text and the message goes to
                            // errorMessage.
                            if (errorLog.Contains(ResourceStrings.MeetingInstanceMarker()))
                            {
                                String instanceIDstr = errorLog.Remove(0, errorLog.LastIndexOf(ResourceStrings.MeetingInstanceSeparator()) + 1);
                                query.MeetingInstanceId = Int32.Parse(instanceIDstr, System.Globalization.CultureInfo.InvariantCulture);
                            }
                            else
                            {
                                query.MeetingInstanceId = -2;
                            }
                            SPList meetingList = workspace.Lists.TryGetList(ResourceStrings.MeetingSeriesListName());
                            if (meetingList != null)
                            {
                                SPListItemCollection meetings = meetingList.GetItems(query);
                                try
                                {
                                    if (meetings != null)
                                    {
                                        // Deleting index 0 count times empties the collection,
                                        // because each delete shifts the remaining items down.
                                        // Example: 3 items means three calls to Delete(0).
                                        int count = meetings.Count;
                                        for (int index = 0; index < count; index++)
                                            meetings.Delete(0);
                                    }
                                }
                                catch (Exception exp)
                                {
                                    errorMessage = exp.Message;
                                }
                            }
                        }
                    }
                }
                }
                finally
                {
                    // Runs even when linking fails, so a list that had versioning on gets it back.
                    if (sealVersion)
                    {
                        list.EnableVersioning = true;
                        list.Update();
                    }
                }
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
            }
            return errorLog;
        }

        /// <summary>
        /// Rewrites links on the page at fileUrl that point into sourceWebUrl so they point into
        /// the page's own web. Returns the accumulated error text, or an empty string on success.
        /// </summary>
        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public String ReplaceWebPageLinks(String sourceWebUrl, String listID, String fileUrl)
        {
            String errorMessage = String.Empty;
            SPWeb web = SPContext.Current.Web;
            SPFile notePage;
            try
            {
                try
                {
                    notePage = web.GetFile(fileUrl);
                    if (notePage != null)
                    {
                        try
                        {
                            if (notePage != null)
                            {
                                if (notePage.ForwardLinks != null)
                                {
                                    // Only forward links whose server-relative URL contains
                                    // sourceWebUrl are chosen.
                                    IEnumerable<SPLink> filteredLinks = from link in notePage.ForwardLinks.Cast<SPLink>()
                                        where link.ServerRelativeUrl != null && link.ServerRelativeUrl.Contains(sourceWebUrl)
                                        select link;

                                    if (filteredLinks != null && filteredLinks.Count() > 0)
                                    {
                                        // The matches are copied into a list before ReplaceLink
                                        // runs, so the query is not evaluated again while links
                                        // change.
                                        List<SPLink> tempLinks = filteredLinks.ToList();
                                        foreach (SPLink link in tempLinks)
                                        {
                                            // A link equal in length to sourceWebUrl is left
                                            // alone, so only links to things inside that web are
                                            // changed.
                                            if (link.ServerRelativeUrl.Length > sourceWebUrl.Length)
                                            {
                                                String replaceUrl = String.Empty;
                                                // When the source is the root-web URL from
                                                // resources, the page web's URL is put in front of
                                                // the link; otherwise every occurrence of
                                                // sourceWebUrl in the link is replaced with it.
                                                // Example: link S/Pages/x.aspx with source S becomes
                                                // W/Pages/x.aspx, where W is the page's web URL.
                                                if (String.Equals(sourceWebUrl, ResourceStrings.RootWebUrl()))
                                                {
                                                    replaceUrl = notePage.Web.ServerRelativeUrl + link.ServerRelativeUrl;
                                                }
                                                else
                                                {
                                                    replaceUrl = link.ServerRelativeUrl.Replace(sourceWebUrl, notePage.Web.ServerRelativeUrl);
                                                }

                                                if (!String.Equals(replaceUrl, String.Empty))
                                                    notePage.ReplaceLink(link.ServerRelativeUrl, replaceUrl);
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            errorMessage += ex.Message;
                        }
                    }
                }
                catch (Exception ex)
                {
                    errorMessage = errorMessage + ResourceStrings.ReplaceLinksErrorPrefix() + ex.Message;
                }
            }
            catch (Exception ex)
            {
                errorMessage = errorMessage + ResourceStrings.ReplaceLinksWebErrorPrefix() + ex.Message;
            }

            return errorMessage;
        }

        /// <summary>
        /// Activates the site-collection feature with the given Guid unless it is already active
        /// there. Returns the error message, or an empty string on success; a bad Guid string comes
        /// back as its FormatException message.
        /// </summary>
        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public String ActivateSiteCollectionFeature(String guid)
        {
            String errorMessage = String.Empty;
            try
            {
                // The site's feature collection returns null for a feature that is not active,
                // which is the only case that adds it.
                SPFeature feature = SPContext.Current.Site.Features[new Guid(guid)];
                if (feature == null)
                {
                    SPContext.Current.Site.Features.Add(new Guid(guid));
                }
            }
            catch (Exception featExcep)
            {
                errorMessage = featExcep.Message;
            }
            return errorMessage;
        }

        /// <summary>
        /// Same as ActivateSiteCollectionFeature but for the context web's features.
        /// </summary>
        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public String ActivateSiteFeature(String guid)
        {
            String errorMessage = String.Empty;
            try
            {
                SPFeature feature = SPContext.Current.Web.Features[new Guid(guid)];
                if (feature == null)
                {
                    SPContext.Current.Web.Features.Add(new Guid(guid));
                }
            }
            catch (Exception featExcep)
            {
                errorMessage = featExcep.Message;
            }
            return errorMessage;
        }

        /// <summary>
        /// Creates a site collection in the web application found from WebAppURL, using elevated
        /// privileges and the given title, language, template and owner. Returns the error message,
        /// or an empty string on success.
        /// </summary>
        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public String CreateSiteCollection(String WebAppURL, String SiteCollectionURL, String title, String description, UInt32 LCID, String webTemplate, String ownerLoginName, String ownerName, String ownerEmail)
        {
            String errorMessage = String.Empty;
            SPSecurity.CodeToRunElevated runCode = null;
            try
            {
                if (runCode == null)
                {
                   // The delegate opens the web application through a site at WebAppURL, allows
                   // unsafe updates on that site, and adds the new site collection with the given
                   // URL, template and owner.
                   runCode = new SPSecurity.CodeToRunElevated(delegate()
                    {
                        using (SPSite site = new SPSite(WebAppURL))
                        {
                            SPWebApplication webApp = site.WebApplication;
                            site.AllowUnsafeUpdates = true;
                            webApp.Sites.Add(SiteCollectionURL, title, description, LCID, webTemplate, ownerLoginName, ownerName, ownerEmail);
                            site.AllowUnsafeUpdates = false;
                        }
                    });
                }
                // The request token must carry the value 1 (UpdateNone) for the elevated code to
                // run; a failed check throws and its message is returned.
                if (this.VerifyUpdaterHeader((int)SPMetadataUpdateType.UpdateNone, 1, 31))
                    SPSecurity.RunWithElevatedPrivileges(runCode);
            }
            catch (Exception createObjectException)
            {
                errorMessage = createObjectException.Message;
            }
            return errorMessage;
        }

        /// <summary>
        /// Maps each feature title in featureCollection to a Guid string. Titles are matched,
        /// ignoring case, against the farm's feature definitions in the current culture. Hidden,
        /// not site-scoped and unknown features are reported in errorMessage instead of being
        /// returned.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public List<String> GetSiteFeatureIds(List<String> featureCollection, out String errorMessage)
        {
            errorMessage = String.Empty;
            List<String> returnValue = new List<String>();
            try
            {
                SPSite site = SPContext.Current.Site;
                try
                {
                    SPFeatureDefinitionCollection features = site.WebApplication.Farm.FeatureDefinitions;
                    foreach (String featureName in featureCollection)
                    {
                        Boolean featureMatched = false;
                        foreach (SPFeatureDefinition feature in features)
                        {
                            String featureTitle = String.Empty;
                            try
                            {
                                featureTitle = feature.GetTitle(CultureInfo.CurrentCulture);
                                if (String.Equals(featureName, featureTitle, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // A Guid already in the result is not added or reported again,
                                    // so repeated titles give one entry.
                                    if (!returnValue.Contains(feature.Id.ToString()))
                                    {
                                        if (feature.Hidden)
                                            errorMessage = errorMessage + ResourceStrings.HiddenFeaturePrefix() + featureName + ResourceStrings.FeatureMessageSuffix();
                                        else if (feature.Scope != SPFeatureScope.Site)
                                            errorMessage = errorMessage + ResourceStrings.FeatureScopePrefix() + featureName + ResourceStrings.FeatureMessageSuffix();
                                        else
                                            returnValue.Add(feature.Id.ToString());
                                    }
                                    featureMatched = true;
                                    break;
                                }
                            }
                            catch (Exception ex)
                            {
                                errorMessage = errorMessage + featureName + ex.Message + ResourceStrings.LineSeparator();
                                // A definition that fails while being read counts as a match, so
                                // no not-found message follows; the scan still goes on to later
                                // definitions.
                                featureMatched = true;
                            }
                        }
                        if (!featureMatched)
                            errorMessage = errorMessage + ResourceStrings.FeatureNotFoundPrefix() + featureName + ResourceStrings.FeatureMessageSuffix();
                    }
                }
                catch (Exception ex)
                {
                    // Outer failures replace any message gathered so far instead of adding to it.
                    errorMessage = ResourceStrings.FeatureDefinitionsErrorPrefix() + ex.Message + ResourceStrings.ErrorSuffix();
                }
            }
            catch (Exception ex)
            {
                errorMessage = ResourceStrings.SiteErrorPrefix() + ex.Message + ResourceStrings.ErrorSuffix();
            }
            return returnValue;
        }

        /// <summary>
        /// Returns the Guid strings of all non-hidden, site-scoped feature definitions in the farm;
        /// errors for single definitions are gathered in errorMessage.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public List<String> GetSiteFeatures(out String errorMessage)
        {
            errorMessage = String.Empty;
            List<String> returnValue = new List<String>();
            try
            {
                SPSite site = SPContext.Current.Site;
                try
                {
                    SPFeatureDefinitionCollection features = site.WebApplication.Farm.FeatureDefinitions;
                    foreach (SPFeatureDefinition feature in features)
                    {
                        try
                        {
                            String featureId = feature.Id.ToString();
                            if (!returnValue.Contains(featureId) && !feature.Hidden && feature.Scope == SPFeatureScope.Site)
                                returnValue.Add(featureId);
                        }
                        catch (Exception ex)
                        {
                            errorMessage = errorMessage + ex.Message + ResourceStrings.LineSeparator();
                        }
                    }
                }
                catch (Exception ex)
                {
                    errorMessage = ResourceStrings.FeatureDefinitionsErrorPrefix() + ex.Message + ResourceStrings.ErrorSuffix();
                }
            }
            catch (Exception ex)
            {
                errorMessage = ResourceStrings.SiteErrorPrefix() + ex.Message + ResourceStrings.ErrorSuffix();
            }
            return returnValue;
        }

        /// <summary>
        /// Finds terms in the term set bound to a managed metadata field whose labels match
        /// termLabel, exactly or by prefix, with at most resultCollectionSize results. Each result
        /// carries its WSS ID from GetWssIdOfTerm, "-1" when that fails.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public List<TermDetails> GetTermsByLabel(Guid listGuid, String fieldName, String termLabel, Boolean exactMatch, Int32 resultCollectionSize)
        {
            Guid termStoreGuid = Guid.Empty;
            Guid termSetGuid = Guid.Empty;
            List<TermDetails> termInformation = new List<TermDetails>();
            String wssID = string.Empty;
            String termPath = string.Empty;
            string errorMessage = string.Empty;
            try
            {
                SPSite site = SPContext.Current.Site;
                try
                {
                    SPWeb web = SPContext.Current.Web;

                    try
                    {
                        SPServiceContext serviceContext = SPServiceContext.GetContext(site);
                        SPList list = web.Lists[listGuid];

                        SPField field = list.Fields.GetFieldByInternalName(fieldName);
                        // The field must be a TaxonomyField; its SspId and TermSetId give the term
                        // store and term set to search.
                        TaxonomyField taxonomyField = (TaxonomyField)field;
                        TaxonomySession session = new TaxonomySession(site);

                        termStoreGuid = taxonomyField.SspId;
                        termSetGuid = taxonomyField.TermSetId;

                        TermStore termStore = Microsoft.SharePoint.Taxonomy.OM.CodeBehind.TermStoreManager.GetTermStore(session, termStoreGuid);
                        TermSet termSet = termStore.GetTermSet(termSetGuid);
                        try
                        {
                            // An empty or missing term set returns an empty list without an error.
                            if (termSet != null && termSet.Terms.Count > 0)
                            {
                                // exactMatch picks ExactMatch; otherwise labels starting with
                                // termLabel are returned.
                                StringMatchOption stringMatch = exactMatch ? StringMatchOption.ExactMatch : StringMatchOption.StartsWith;

                                TermCollection termCollection = termSet.GetTerms(termLabel, false, stringMatch, resultCollectionSize, false);
                                if (termCollection.Count > 0)
                                {
                                    foreach (Term term in termCollection)
                                    {
                                        int wssValue = -1;
                                        try
                                        {
                                            // A failing WSS lookup becomes -1 rather than aborting
                                            // the term.
                                            wssValue = this.GetWssIdOfTerm(termStoreGuid, termSetGuid, term.Id);
                                        }
                                        catch { wssValue = -1; }
                                        try
                                        {
                                            termInformation.Add(new TermDetails(term.Id.ToString(), term.Name, term.GetPath(), wssValue.ToString()));
                                        }
                                        catch { }
                                    }
                                }
                            }
                        }
                        catch (Exception ex1)
                        {
                            errorMessage = ResourceStrings.TermErrorPrefix() + ex1.Message + ResourceStrings.ErrorSuffix();
                        }
                    }
                    catch (Exception ex2)
                    {
                        errorMessage = ResourceStrings.TaxonomyFieldErrorPrefix() + ex2.Message + ResourceStrings.ErrorSuffix();
                    }
                }
                catch (Exception ex3)
                {
                    errorMessage = ResourceStrings.WebErrorPrefix() + ex3.Message + ResourceStrings.ErrorSuffix();
                }
            }
            catch (Exception ex4)
            {
                errorMessage = ResourceStrings.SiteErrorPrefix() + ex4.Message + ResourceStrings.ErrorSuffix();
            }

            // An error at any level becomes a fault, even if some terms were already collected.
            if (!string.IsNullOrEmpty(errorMessage))
                throw new SoapException(errorMessage, SoapException.ClientFaultCode);
            return termInformation;
        }

        /// <summary>
        /// Returns the first WSS ID of a term in the site, or -1 when none exists. Also called
        /// directly by GetTermsByLabel and AddTerms, which bypasses the SOAP pipeline.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public Int32 GetWssIdOfTerm(Guid sspId, Guid termSetId, Guid termId)
        {
            SPSite site = SPContext.Current.Site;
            Int32 intValue = -1;
            Int32[] wssIds = null;

            TaxonomySession session = new TaxonomySession(site, true);
            TermStore termStore = Microsoft.SharePoint.Taxonomy.OM.CodeBehind.TermStoreManager.GetTermStore(session, sspId);
            // Asks for at most one ID without descendants, so only wssIds[0] can be set; an empty
            // array keeps -1.
            wssIds = TaxonomyField.GetWssIdsOfTerm(site, termStore.Id, termSetId, termId, false, 1);
            if (wssIds.Length > 0)
                intValue = wssIds[0];

            return intValue;
        }

        /// <summary>
        /// Describes the context site collection: server-relative URL, title, description, template
        /// and language of the web opened from it, and the owner's login, name and email.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public SiteCollectionDetails GetSiteCollection()
        {
            SiteCollectionDetails returnValue = new SiteCollectionDetails();
            String errorMessage = String.Empty;
            try
            {
                SPSite site = SPContext.Current.Site;
                SPWeb rootWeb = site.OpenWeb();
                returnValue.SiteCollectionURL = site.ServerRelativeUrl;
                returnValue.Description = rootWeb.Description;
                returnValue.Title = rootWeb.Title;
                returnValue.WebTemplate = rootWeb.WebTemplate;
                returnValue.LCID = rootWeb.Language;
                // Any failure, including a missing owner, becomes a fault with the site-collection
                // prefix and no partial result.
                returnValue.OwnerLoginName = site.Owner.LoginName;
                returnValue.OwnerName = site.Owner.Name;
                returnValue.OwnerEmail = site.Owner.Email;
            }
            catch (Exception ex)
            {
                errorMessage = ResourceStrings.SiteCollectionErrorPrefix() + ex.Message;
            }
            if (!String.IsNullOrEmpty(errorMessage))
            {
                throw new SoapException(errorMessage, SoapException.ClientFaultCode);
            }
            return returnValue;
        }

        /// <summary>
        /// Creates a chain of terms under the term parentID, or at the root of the field's term set
        /// when that term is not found. Commits the changes and returns details of the last term
        /// created. An empty hierarchy returns null without error.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public TermDetails AddTerms(Guid listGuid, String fieldName, Guid parentID, String termsHierarchy)
        {
            Guid termStoreGuid = Guid.Empty;
            Guid termSetGuid = Guid.Empty;
            Boolean createSuccess = true;
            TermDetails termInformation = null;
            String wssID = string.Empty;
            String termPath = string.Empty;
            String errorMessage = String.Empty;
            Term parentTerm = null;
            try
            {
                SPSite site = SPContext.Current.Site;
                try
                {
                    SPWeb web = SPContext.Current.Web;

                    try
                    {
                        SPServiceContext serviceContext = SPServiceContext.GetContext(site);
                        SPList list = web.Lists[listGuid];

                        SPField field = list.Fields.GetFieldByInternalName(fieldName);
                        TaxonomyField taxonomyField = (TaxonomyField)field;
                        TaxonomySession session = new TaxonomySession(site, true);

                        termStoreGuid = taxonomyField.SspId;
                        termSetGuid = taxonomyField.TermSetId;

                        TermStore termStore = Microsoft.SharePoint.Taxonomy.OM.CodeBehind.TermStoreManager.GetTermStore(session, termStoreGuid);
                        TermSet termSet = termStore.GetTermSet(termSetGuid);
                        parentTerm = termSet.GetTerm(parentID);
                        try
                        {
                            Term term = null;
                            // The hierarchy is split on the resource separator and empty segments
                            // are dropped. Example: segments X, Y, Z with no parent found create X
                            // at the set root, Y under X and Z under Y, and details of Z are
                            // returned.
                            String[] termsArray = termsHierarchy.Split(new String[] { ResourceStrings.TermPathSeparator() }, StringSplitOptions.RemoveEmptyEntries);
                            foreach (String fieldValue in termsArray)
                            {
                                try
                                {
                                    if (parentTerm == null)
                                    {
                                        term = termSet.CreateTerm(fieldValue, termStore.DefaultLanguage);
                                        parentTerm = term;
                                    }
                                    else
                                    {
                                        term = parentTerm.CreateTerm(fieldValue, termStore.DefaultLanguage);
                                        parentTerm = term;
                                    }
                                }
                                catch (Exception ex1)
                                {
                                    // The first creation failure stops the loop and blocks
                                    // CommitAll, so terms created before it in this call are not
                                    // saved.
                                    errorMessage = ResourceStrings.CreateTermErrorPrefix() + fieldValue + ResourceStrings.CreateTermErrorInfix() + ex1.Message;
                                    createSuccess = false;
                                    break;
                                }
                            }
                            if (createSuccess && term != null)
                            {
                                // CommitAll saves the new terms and FlushCache clears cached term
                                // store data before the WSS ID lookup.
                                termStore.CommitAll();
                                termStore.FlushCache();

                                Int32 wssValue = -1;
                                try
                                {
                                    wssValue = this.GetWssIdOfTerm(termStoreGuid, termSetGuid, term.Id);
                                }
                                catch { wssValue = -1; }
                                termInformation = new TermDetails(term.Id.ToString(), term.Name, term.GetPath(), wssValue.ToString());
                            }
                        }
                        catch (Exception ex1)
                        {
                            createSuccess = false;
                            errorMessage = ResourceStrings.TermErrorPrefix() + ex1.Message + ResourceStrings.ErrorSuffix();
                        }
                    }
                    catch (Exception ex2)
                    {
                        createSuccess = false;
                        errorMessage = ResourceStrings.TaxonomyFieldErrorPrefix() + ex2.Message + ResourceStrings.ErrorSuffix();
                    }
                }
                catch (Exception ex3)
                {
                    createSuccess = false;
                    errorMessage = ResourceStrings.WebErrorPrefix() + ex3.Message + ResourceStrings.ErrorSuffix();
                }
            }
            catch (Exception ex4)
            {
                createSuccess = false;
                errorMessage = ResourceStrings.SiteErrorPrefix() + ex4.Message + ResourceStrings.ErrorSuffix();
            }

            if (!string.IsNullOrEmpty(errorMessage))
            {
                throw new SoapException(errorMessage, SoapException.ClientFaultCode);
            }
            return termInformation;
        }

        /// <summary>
        /// Creates a document set named documentSetName under the folder at parentFolderURL, using
        /// the content type ID string documentSetID and no extra properties. Returns true on
        /// success; failures throw a fault with the matching prefix.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public Boolean CreateDocumentSet(String parentFolderURL, String documentSetID, String documentSetName, Boolean defaultProvisioning)
        {
            Boolean returnValue = false;
            String errorMessage = String.Empty;
            try
            {
                SPSite site = SPContext.Current.Site;
                try
                {
                    SPWeb web = SPContext.Current.Web;

                    try
                    {
                        SPFolder parentFolder = web.GetFolder(parentFolderURL);
                        SPContentTypeId contentTypeId = new SPContentTypeId(documentSetID);
                        // defaultProvisioning is passed through to DocumentSet.Create unchanged.
                        DocumentSet targetDocSet = DocumentSet.Create(parentFolder, documentSetName, contentTypeId, null, defaultProvisioning);
                        if(targetDocSet != null)
                            returnValue = true;
                    }
                    catch (Exception ex1)
                    {
                        returnValue = false;
                        errorMessage = ResourceStrings.DocumentSetCreateErrorPrefix() + ex1.Message + ResourceStrings.ErrorSuffix();
                    }
                }
                catch (Exception ex2)
                {
                    returnValue = false;
                    errorMessage = ResourceStrings.WebErrorPrefix() + ex2.Message + ResourceStrings.ErrorSuffix();
                }
            }
            catch (Exception ex3)
            {
                returnValue = false;
                errorMessage = ResourceStrings.SiteErrorPrefix() + ex3.Message + ResourceStrings.ErrorSuffix();
            }

            if (!string.IsNullOrEmpty(errorMessage))
            {
                throw new SoapException(errorMessage, SoapException.ClientFaultCode);
            }
            return returnValue;
        }

        /// <summary>
        /// Returns every URL the document ID service finds for documentID in the site at siteURL;
        /// any error becomes a fault.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public List<String> FindUrlsById(String siteURL, String documentID)
        {
            String errorMessage = String.Empty;
            List<String> returnValue = new List<String>();
            try
            {
                using (SPSite site = new SPSite(siteURL))
                {
                    try
                    {
                        String[] urlValues = DocumentId.FindUrlsById(site, documentID);
                        if (urlValues.Length > 0)
                            returnValue.AddRange(urlValues);
                    }
                    catch (Exception ex)
                    {
                        errorMessage = ResourceStrings.DocumentIdErrorPrefix() + ex.Message + ResourceStrings.ErrorSuffix();
                    }
                }
            }
            catch (Exception ex)
            {
                errorMessage = ResourceStrings.SiteErrorPrefix() + ex.Message + ResourceStrings.ErrorSuffix();
            }

            if (!string.IsNullOrEmpty(errorMessage))
            {
                throw new SoapException(errorMessage, SoapException.ClientFaultCode);
            }
            return returnValue;
        }

        /// <summary>
        /// Returns the content organizer drop-off library URL of the web at webURL; any error
        /// becomes a fault with the matching prefix.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public String GetDropOffLibraryUrl(String webURL)
        {
            String errorMessage = String.Empty;
            String dropOffPath = String.Empty;
            try
            {
                using (SPSite site = new SPSite(webURL))
                {
                    try
                    {
                        using (SPWeb web = site.OpenWeb())
                        {
                            try
                            {
                                Microsoft.Office.RecordsManagement.RecordsRepository.EcmDocumentRoutingWeb routingWeb = new Microsoft.Office.RecordsManagement.RecordsRepository.EcmDocumentRoutingWeb(web);
                                dropOffPath = routingWeb.DropOffZoneUrl;
                            }
                            catch (Exception ex1)
                            {
                                dropOffPath = String.Empty;
                                errorMessage = ResourceStrings.DropOffLibraryErrorPrefix() + ex1.Message + ResourceStrings.ErrorSuffix();
                            }
                        }
                    }
                    catch (Exception ex2)
                    {
                        dropOffPath = String.Empty;
                        errorMessage = ResourceStrings.WebErrorPrefix() + ex2.Message + ResourceStrings.ErrorSuffix();
                    }
                }
            }
            catch (Exception ex3)
            {
                dropOffPath = String.Empty;
                errorMessage = ResourceStrings.SiteErrorPrefix() + ex3.Message + ResourceStrings.ErrorSuffix();
            }

            if (!string.IsNullOrEmpty(errorMessage))
            {
                throw new SoapException(errorMessage, SoapException.ClientFaultCode);
            }
            return dropOffPath;
        }

        /// <summary>
        /// Asks the content organizer of the web at webURL where the item at fileURL would finally
        /// be routed. Returns an empty string when the item is not found.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public String GetFinalRoutingDestinationFolderUrl(String webURL, String fileURL)
        {
            String errorMessage = String.Empty;
            String routingDestinationURL = String.Empty;
            SPListItem item = null;
            Microsoft.Office.RecordsManagement.RecordsRepository.EcmDocumentRoutingWeb routingWeb = null;
            try
            {
                using (SPSite site = new SPSite(webURL))
                {
                    try
                    {
                        using (SPWeb web = site.OpenWeb())
                        {
                            try
                            {
                                item = web.GetListItem(fileURL);
                                if (item != null)
                                {
                                    routingWeb = new Microsoft.Office.RecordsManagement.RecordsRepository.EcmDocumentRoutingWeb(web);
                                    routingDestinationURL = routingWeb.Router.GetFinalRoutingDestinationFolderUrl(item);
                                }
                            }
                            catch (Exception ex1)
                            {
                                routingDestinationURL = String.Empty;
                                errorMessage = ResourceStrings.RoutingDestinationErrorPrefix() + ex1.Message + ResourceStrings.ErrorSuffix();
                            }
                        }
                    }
                    catch (Exception ex2)
                    {
                        routingDestinationURL = String.Empty;
                        errorMessage = ResourceStrings.WebErrorPrefix() + ex2.Message + ResourceStrings.ErrorSuffix();
                    }
                }
            }
            catch (Exception ex3)
            {
                routingDestinationURL = String.Empty;
                errorMessage = ResourceStrings.SiteErrorPrefix() + ex3.Message + ResourceStrings.ErrorSuffix();
            }

            if (!string.IsNullOrEmpty(errorMessage))
            {
                throw new SoapException(errorMessage, SoapException.ClientFaultCode);
            }
            return routingDestinationURL;
        }

        /// <summary>
        /// Captures a new version of the document set in the folder at relativeFolderUrl. Each
        /// stage throws a plain Exception with its own prefix, and the outer catch adds the site
        /// prefix, so messages are nested two deep.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public void CaptureDocumentSetVersion(Guid listID, String relativeFolderUrl, Boolean isMajor, String comments = "")
        {
            DocumentSet set = null;
            SPFolder folder = null;
            try
            {
                SPSite site = SPContext.Current.Site;
                SPWeb web = SPContext.Current.Web;
                SPList list;
                try
                {
                    // The list lookup by Guid throws when the list does not exist, which stops the
                    // call before the folder is used.
                    list = web.Lists[listID];
                    folder = web.GetFolder(relativeFolderUrl);
                    if (folder == null)
                        throw new Exception(ResourceStrings.FolderNotFoundMessage());
                }
                catch (Exception ex)
                {
                    throw new Exception(ResourceStrings.FolderErrorPrefix() + ex.Message + ResourceStrings.ErrorSuffix());
                }

                try
                {
                    set = DocumentSet.GetDocumentSet(folder);
                    if (set == null)
                        throw new Exception(ResourceStrings.DocumentSetNotFoundMessage());
                }
                catch (Exception ex)
                {
                    throw new Exception(ResourceStrings.DocumentSetErrorPrefix() + ex.Message + ResourceStrings.ErrorSuffix());
                }

                try
                {
                    // isMajor and comments go straight to the document set's version collection;
                    // comments defaults to an empty string.
                    set.VersionCollection.Add(isMajor, comments);
                }
                catch (Exception ex)
                {
                    throw new Exception(ResourceStrings.DocumentSetVersionErrorPrefix() + ex.Message + ResourceStrings.ErrorSuffix());
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ResourceStrings.SiteErrorPrefix() + ex.Message + ResourceStrings.ErrorSuffix());
            }
        }

        /// <summary>
        /// Returns the web application's blocked file extensions; a failure is rethrown as a plain
        /// Exception, which ASP.NET turns into a SOAP fault.
        /// </summary>
        [WebMethod, SoapHeader("ServiceHeader", Direction = SoapHeaderDirection.InOut)]
        public Collection<String> BlockedFileTypes()
        {
            Collection<String> blockedTypes = new Collection<String>();
            try
            {
                SPSite site = SPContext.Current.Site;
                SPWebApplication webApp = site.WebApplication;
                blockedTypes = webApp.BlockedFileExtensions;
            }
            catch (Exception bltpExp)
            {
                throw new Exception(ResourceStrings.BlockedFileTypesErrorPrefix() + bltpExp.Message + ResourceStrings.ErrorSuffix());
            }
            return blockedTypes;
        }

        /// <summary>
        /// Returns the web application's maximum upload size, which SharePoint keeps in megabytes.
        /// </summary>
        [WebMethod, SoapHeader("ServiceHeader", Direction = SoapHeaderDirection.InOut)]
        public Int32 MaximumUploadSize()
        {
            Int32 returnValue = 0;
            try
            {
                SPSite site = SPContext.Current.Site;
                SPWebApplication webApp = site.WebApplication;
                returnValue = webApp.MaximumFileSize;
            }
            catch (Exception muploadExp)
            {
                throw new Exception(ResourceStrings.MaximumUploadSizeErrorPrefix() + muploadExp.Message + ResourceStrings.ErrorSuffix());
            }

            return returnValue;
        }

        /// <summary>
        /// Sets the maximum upload size of the context site's web application under elevated
        /// privileges after the fetcher header check. Returns true once the update runs; every
        /// failure is rethrown with its prefix.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public Boolean SetMaximumUploadSize(Int32 value)
        {
            try
            {
                SPSite currSite = SPContext.Current.Site;
                if (this.VerifyFetcherHeader())
                    SPSecurity.RunWithElevatedPrivileges(delegate()
                    {
                        // The site is reopened from its URL inside the elevated delegate so the
                        // web application object is read and updated under the elevated identity.
                        using (SPSite site = new SPSite(currSite.Url))
                        {
                            SPWebApplication webApp = site.WebApplication;
                            webApp.MaximumFileSize = value;
                            webApp.Update();
                        }
                    });
                return true;
            }
            catch (Exception muploadExp)
            {
                throw new Exception(ResourceStrings.SetMaximumUploadSizeErrorPrefix() + muploadExp.Message + ResourceStrings.ErrorSuffix());
            }
        }

        /// <summary>
        /// Returns the file names of all solutions in the farm's solution store.
        /// </summary>
        [WebMethod, SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public List<String> GetFeaturesList()
        {
            List<String> returnValue = new List<String>();
            String errorMessage = String.Empty;
            try
            {
                foreach (Microsoft.SharePoint.Administration.SPSolution solution in SPFarm.Local.Solutions)
                {
                    returnValue.Add(solution.SolutionFile.Name);
                }
            }
            catch (Exception ex)
            {
                errorMessage = ResourceStrings.SolutionsErrorPrefix() + ex.Message;
            }
            if (!String.IsNullOrEmpty(errorMessage))
            {
                throw new SoapException(errorMessage, SoapException.ClientFaultCode);
            }
            return returnValue;
        }

        /// <summary>
        /// Writes the uploaded bytes to a file named docname in the server's temp folder and adds
        /// it to the farm solution store. It then looks the solution up by that same name and
        /// deploys it immediately; any failure is rethrown with the solution name.
        /// </summary>
        [WebMethod]
        public Boolean SaveWSPDocument(byte[] docbinaryarray, string docname)
        {
            try
            {
                string docpath = string.Empty;
                // CombineWithinFolder rejects names that would resolve outside the temp folder.
                docpath = CombineWithinFolder(Path.GetTempPath(), docname);
                FileStream writeStream = new FileStream(docpath, FileMode.Create, FileAccess.ReadWrite);
                writeStream.Write(docbinaryarray, 0, docbinaryarray.Length);
                writeStream.Close();

                SPFarm.Local.Solutions.Add(docpath);

                // The lookup assumes the solution store names the solution after the file name
                // passed in.
                var obj = SPFarm.Local.Solutions[docname] as Microsoft.SharePoint.Administration.SPSolution;
                obj.Deploy(System.DateTime.Now, false, true);
            }
            catch (Exception ex)
            {
                throw new Exception(ResourceStrings.SolutionUploadErrorPrefix() + docname + ResourceStrings.SolutionErrorInfix() + ex.Message + ResourceStrings.ErrorSuffix());
            }
            return true;
        }

        /// <summary>
        /// Copies the farm solution whose name matches DocumentName, ignoring case, into the temp
        /// folder and returns the file's bytes. If no solution matches, whatever file already sits
        /// at that temp path is read instead, or the open fails.
        /// </summary>
        [WebMethod]
        public byte[] GetWSPDocument(string DocumentName)
        {
            byte[] fileByteArray = null;
            try
            {
                string docpath = string.Empty;
                docpath = CombineWithinFolder(Path.GetTempPath(), DocumentName);

                foreach (Microsoft.SharePoint.Administration.SPSolution solution in SPFarm.Local.Solutions)
                {
                    if (String.Equals(solution.Name, DocumentName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        solution.SolutionFile.SaveAs(docpath);
                        break;
                    }
                }

                FileStream readStream = new FileStream(docpath, FileMode.Open, FileAccess.Read);
                // The whole file is read in one call into an array sized from the stream length.
                int filesize = (int)readStream.Length;
                fileByteArray = new byte[filesize];
                readStream.Read(fileByteArray, 0, filesize);
                readStream.Close();
            }
            catch (Exception ex)
            {
                throw new Exception(ResourceStrings.TextFragment28() + DocumentName + ResourceStrings.SolutionErrorInfix() + ex.Message + ResourceStrings.ErrorSuffix());
            }

            return fileByteArray;
        }

        /// <summary>
        /// Joins fileName onto baseFolder and returns the full path only if it stays strictly
        /// inside that folder; otherwise it throws ArgumentOutOfRangeException. Example: with base
        /// T, "x.wsp" gives T\x.wsp, "..\x.wsp" resolves outside T and throws, and an empty name
        /// resolves to T itself and throws because the lengths match.
        /// </summary>
        private static String CombineWithinFolder(String baseFolder, String fileName)
        {
            String basePath = Path.GetFullPath(baseFolder);
            // The trailing separator makes the prefix test below exact, so a sibling folder whose
            // name starts with T's name does not pass.
            if (!basePath.EndsWith(Path.DirectorySeparatorChar.ToString()))
                basePath += Path.DirectorySeparatorChar;
            // Path.Combine returns a rooted fileName unchanged, so an absolute path passes only if
            // it already lies under the base folder.
            String fullPath = Path.GetFullPath(Path.Combine(basePath, fileName));
            if (!fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) || fullPath.Length == basePath.Length)
                throw new ArgumentOutOfRangeException("fileName");
            return fullPath;
        }

        /// ///////////////// SERVICE VERIFY FUNCTIONS ///////////////// 
        #region Service Verify

        private String GenerateServiceTicket()
        {
            // Builds a ticket as a Guid of 16 random bytes, with the ASCII bytes of a resource
            // identifier written over every second byte from index 2 onward. The zeroing is
            // overwritten by GetBytes right after.
            Byte[] guidBytes = new Byte[16];
            Array.Clear(guidBytes, 0, 16);
            using (RNGCryptoServiceProvider randValue = new RNGCryptoServiceProvider())
            {
                randValue.GetBytes(guidBytes);
            }
            String serviceIdentifier = ResourceStrings.TextFragment25();
            Byte[] identifierBytes = Encoding.ASCII.GetBytes(serviceIdentifier);
            Int32 i = 0;
            Int32 j = 2;
            // Identifier byte i goes to position 2 + 2i, so a six-byte identifier fills positions
            // 2, 4, 6, 8, 10 and 12, exactly the positions VerifyTicket reads back.
            while (i < identifierBytes.Length)
            {
                guidBytes[j] = identifierBytes[i];
                i++;
                j += 2;
            }
            // new Guid(byte[]) and Guid.ToByteArray are inverses, so the string form keeps the
            // identifier bytes at the same positions when the client sends it back.
            return new Guid(guidBytes).ToString();
        }

        /// <summary>
        /// verifies the service header parity
        /// </summary>
        private Boolean VerifyServiceParity(String serviceParity)
        {
            // Passes the parity text to App.ProductService.GetCalibrator and accepts it only if
            // the result equals a resource value; a calibrator exception becomes a fault, never a
            // false return.
            String sum = String.Empty;
            try
            {
                sum = App.ProductService.GetCalibrator(serviceParity);
            }
            catch (Exception exp)
            {
                sum = String.Empty;
                throw new SoapException(ResourceStrings.TextFragment26() + exp.Message, SoapException.ClientFaultCode);
            }
            return (String.Compare(sum, ResourceStrings.TextFragment27()) == 0);
        }

        /// <summary>
        /// verify the ticket
        /// </summary>
        private Boolean VerifyTicket(String serviceTicket)
        {
            // Parses the ticket as a Guid and reads the six bytes at positions 2 through 12 as
            // ASCII. It matches only when those bytes spell the identifier GenerateServiceTicket
            // embedded, so the identifier must be six characters for a ticket to pass.
            Guid guid = Guid.Empty;
            String serviceIdentifier = "";
            try
            {
                // Text that is not a Guid throws here, and the call ends with a fault instead of
                // returning false.
                guid = new Guid(serviceTicket);
                Byte[] guidBytes = guid.ToByteArray();
                Byte[] identifierBytes = new Byte[6];
                Array.Clear(identifierBytes, 0, 6);
                Int32 i = 2;
                Int32 j = 0;
                while (i <= 12)
                {
                    identifierBytes[j] = guidBytes[i];
                    i += 2;
                    j++;
                }
                serviceIdentifier = Encoding.ASCII.GetString(identifierBytes);
            }
            catch (Exception verifyExp)
            {
                throw new SoapException(ResourceStrings.TextFragment24() + verifyExp.Message, SoapException.ClientFaultCode);
            }
            return (String.Compare(serviceIdentifier, ResourceStrings.TextFragment25()) == 0);
        }

        /// <summary>
        /// retrieves the token
        /// </summary>
        private Int32 RetrieveToken(String requestToken)
        {
            // Decodes the token with XmlConvert.DecodeName, takes its ASCII bytes, reads byte 2 as
            // an offset and returns the byte at that offset. Example: if byte 2 is 5 and byte 5 is
            // 6, the result is 6. Returns -1 for a null token, one shorter than three bytes, or an
            // offset past the end.
            Int32 index = 2;
            Int32 offset = -1;
            Int32 retValue = -1;
            try
            {
                if (requestToken != null)
                {
                    // Encoding.ASCII turns characters above 127 into '?', so only ASCII characters
                    // keep their values through this step.
                    Byte[] securedToken = Encoding.ASCII.GetBytes(XmlConvert.DecodeName(requestToken));
                    if (index < securedToken.Length)
                    {
                        offset = securedToken[index];
                        if ((offset != -1) && (offset < securedToken.Length))
                        {
                            retValue = securedToken[offset];
                        }
                    }
                }
            }
            catch (Exception routeExp)
            {
                throw new SoapException(ResourceStrings.TextFragment23() + routeExp.Message, SoapException.ClientFaultCode);
            }
            return retValue;
        }

        /// <summary>
        /// verifies the request parity
        /// </summary>
        private Boolean VerifyRequestParity(String requestParity)
        {
            // Same calibrator check as VerifyServiceParity, but compared with the request-parity
            // resource value.
            String sum = "";
            try
            {
                sum = App.ProductService.GetCalibrator(requestParity);
            }
            catch (Exception exp)
            {
                sum = "";
                throw new SoapException(ResourceStrings.TextFragment21() + exp.Message, SoapException.ClientFaultCode);
            }
            return String.Compare(sum, ResourceStrings.TextFragment22()) == 0;
        }

        /// <summary>
        /// Never returns false: it returns true or throws a distinct fault for each failed step.
        /// The steps, in order, are header present, ticket valid, token in the range, token equal
        /// to requestedtype, and request parity accepted. Example: requestedtype 6 with a token of
        /// 6 reaches the parity check, a token of 4 fails as a mismatch, and -1 fails the range
        /// test.
        /// </summary>
        private Boolean VerifyUpdaterHeader(int requestedtype, int lowerlimit, int upperlimit)
        {
            if (this.UpdaterHeader != null)
            {
                if ((this.UpdaterHeader.ServiceTicket != null) && (this.VerifyTicket(this.UpdaterHeader.ServiceTicket)))
                {
                    int type = this.RetrieveToken(this.UpdaterHeader.RequestToken);
                    if ((type >= lowerlimit) && (type <= upperlimit))
                    {
                        if (type == requestedtype)
                        {
                            if ((this.UpdaterHeader.RequestParity != null) && (this.VerifyRequestParity(this.UpdaterHeader.RequestParity)))
                                return true;
                            else
                                throw new SoapException(ResourceStrings.TextFragment17(), SoapException.ClientFaultCode);
                        }
                        else
                            throw new SoapException(ResourceStrings.TextFragment18(), SoapException.ClientFaultCode);
                    }
                    else
                        throw new SoapException(ResourceStrings.TextFragment19(), SoapException.ClientFaultCode);
                }
                else
                    throw new SoapException(ResourceStrings.TextFragment13(), SoapException.ClientFaultCode);
            }
            else
                throw new SoapException(ResourceStrings.TextFragment20(), SoapException.ClientFaultCode);

        }
        /// <summary>
        /// Calibrator check for the fetcher header's parity, compared with its own resource value;
        /// calibrator failures become faults.
        /// </summary>
        private Boolean VerifyFetcherHeaderParity(String requestParity)
        {
            String sum = "";
            try
            {
                sum = App.ProductService.GetCalibrator(requestParity);
            }
            catch (Exception exp)
            {
                sum = "";
                throw new SoapException(ResourceStrings.TextFragment15() + exp.Message, SoapException.ClientFaultCode);
            }
            return (String.Compare(sum, ResourceStrings.TextFragment16()) == 0);
        }

        /// <summary>
        /// Never returns false: it needs a header, a ticket that VerifyTicket accepts and a
        /// FetchRequestParity that passes, and throws a separate fault for each missing piece.
        /// Unlike the updater check, no request token is involved.
        /// </summary>
        private Boolean VerifyFetcherHeader()
        {
            if (this.FetcherHeader != null)
            {
                if ((this.FetcherHeader.ServiceTicket != null) && (this.VerifyTicket(this.FetcherHeader.ServiceTicket)))
                {
                    if ((this.FetcherHeader.FetchRequestParity != null) && (this.VerifyFetcherHeaderParity(this.FetcherHeader.FetchRequestParity)))
                    {
                        return true;
                    }
                    else
                        throw new SoapException(ResourceStrings.TextFragment12(), SoapException.ClientFaultCode);
                }
                else
                    throw new SoapException(ResourceStrings.TextFragment13(), SoapException.ClientFaultCode);
            }
            else
                throw new SoapException(ResourceStrings.TextFragment14(), SoapException.ClientFaultCode);

        }

        /// <summary>
        /// Sets userID to the parsed number, or to -1 when the text is null or not an Int32.
        /// Example: "17" gives 17, "0" gives 0, "abc" gives -1, and callers then use the current
        /// user.
        /// </summary>
        private void PerformUserConversion(String inputValue, out Int32 userID)
        {
            if (!Int32.TryParse(inputValue, out userID))
                userID = -1; 		// The current user details are retieved
        }
        #endregion

        /// <summary>
        /// Maps a view type name, compared against six resource strings ignoring case, onto an
        /// SPViewType. Text that matches none of them yields Gantt, the same result as the first
        /// match.
        /// </summary>
        private SPViewCollection.SPViewType RetrieveViewType(String viewTypeString)
        {
            SPViewCollection.SPViewType retValue = SPViewCollection.SPViewType.Gantt;

            if (String.Equals(ResourceStrings.TextFragment6(), viewTypeString, StringComparison.InvariantCultureIgnoreCase))
            {
                retValue = SPViewCollection.SPViewType.Gantt;
            }
            else if (String.Equals(ResourceStrings.TextFragment7(), viewTypeString, StringComparison.InvariantCultureIgnoreCase))
            {
                retValue = SPViewCollection.SPViewType.Calendar;
            }
            else if (String.Equals(ResourceStrings.TextFragment8(), viewTypeString, StringComparison.InvariantCultureIgnoreCase))
            {
                retValue = SPViewCollection.SPViewType.Html;
            }
            else if (String.Equals(ResourceStrings.TextFragment9(), viewTypeString, StringComparison.InvariantCultureIgnoreCase))
            {
                retValue = SPViewCollection.SPViewType.Grid;
            }
            else if (String.Equals(ResourceStrings.TextFragment10(), viewTypeString, StringComparison.InvariantCultureIgnoreCase))
            {
                retValue = SPViewCollection.SPViewType.Chart;
            }
            else if (String.Equals(ResourceStrings.TextFragment11(), viewTypeString, StringComparison.InvariantCultureIgnoreCase))
            {
                retValue = SPViewCollection.SPViewType.Recurrence;
            }

            return retValue;
        }
    }
}
