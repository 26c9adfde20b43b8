/*
 * Holds the data types the planner passes around for SharePoint entities and for a WS-Trust token
 * request. SharePointEntityInfo wraps an imported entity with its web, list and item and renders
 * them as one XML element string. The ISQLiteEntityReadable types each fill themselves from the
 * current row of a DbDataReader by column name. WSTrustFeb2005ContractClient forwards asynchronous
 * Issue calls to a WCF channel, and RequestBodyWriter serializes a RequestSecurityToken into the
 * request body.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using Pelvera.Dockit.Planner.Core.Utilities;
using System.Data.Common;
using System.Xml.Linq;
using System.ServiceModel;
using Microsoft.IdentityModel.Protocols.WSTrust;
using System.IdentityModel.Protocols.WSTrust;
using Pelvera.DocKIT.Core.Logging;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;
using SPListCache = Pelvera.DocKIT.Core.SharePoint.SPListCache;
using ISQLiteEntityReadable = Pelvera.DocKIT.Core.Utilities.ISQLiteEntityReadable;
using MappedPrincipalCacheState = Pelvera.DocKIT.Core.Azure.MappedPrincipalCacheState;


namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// Only the three-argument constructor fills Item, List, Web and Type, taking List from the
    /// item's containing list and Web from that list's parent; the other two leave them null and
    /// Type at its default.
    /// </summary>
    public sealed class SharePointEntityInfo
    {
        internal SharePointEntityInfo(SPEntity importEntity, string relativeUrl)
        {
            ImportEntity = importEntity;
            RelativeUrl = relativeUrl;
        }

        /// <summary>
        /// Sets ImportItemEntity instead of ImportEntity; the other stays null.
        /// </summary>
        internal SharePointEntityInfo(SPItemEntity importEntity, string relativeUrl)
        {
            ImportItemEntity = importEntity;
            RelativeUrl = relativeUrl;
        }

        internal SharePointEntityInfo(SPEntity importEntity, SPListItemInfo item, string relativeUrl)
            : this(importEntity, relativeUrl)
        {
            Item = item;
            List = Item.ContainingList;
            Web = List.ParentWeb;
            Type = item.IsFolder ? SPEntityType.Folder : SPEntityType.File;
        }

        internal SPEntity ImportEntity { get; private set; }

        internal SPItemEntity ImportItemEntity { get; private set; }

        internal SPWebCache Web { get; private set; }

        internal SPListCache List { get; private set; }

        internal SPListItemInfo Item { get; private set; }

        internal string RelativeUrl { get; private set; }

        internal SPEntityType Type { get; private set; }

        /// <summary>
        /// Reads Web, List and Item, so it throws NullReferenceException on instances from the
        /// first two constructors. Saving to a TextWriter writes an XML declaration, which reports
        /// utf-16 because that is the StringWriter's encoding, then one element with web id, list
        /// id, item id, URL and a folder or file type value.
        /// </summary>
        internal string AsMessageString
        {
            get
            {
                using (StringWriter writer = new StringWriter())
                {
                    XElement root = new XElement(
                                        SharePointMigrationConstants.EntityElementName(),
                                        new XAttribute(SharePointMigrationConstants.WebIdField(), Web.ID),
                                        new XAttribute(SharePointMigrationConstants.ListIdField(), List.ID),
                                        new XAttribute(SharePointMigrationConstants.ItemIdAttribute(), Item.ID),
                                        new XAttribute(SharePointMigrationConstants.UrlAttribute(), Item.Url),
                                        new XAttribute(SharePointMigrationConstants.EntityTypeAttribute(), (Type == SPEntityType.Folder ? SharePointMigrationConstants.FolderTypeValue() : SharePointMigrationConstants.FileTypeValue()))
                                    );
                    root.Save(writer);
                    return writer.ToString();
                }
            }
        }
    }

    /// <summary>
    /// Plain holder; MappedUserTitleOrName starts empty while the cache and state stay at their
    /// defaults until assigned.
    /// </summary>
    internal class MappedPrincipalCache
    {
        internal Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.SPPrincipalCache PrincipalCache;
        internal MappedPrincipalCacheState State;
        internal string MappedUserTitleOrName = string.Empty;
    }

    public sealed class PreValidationResults : ISQLiteEntityReadable
    {
        private string _sourcePath;

        public string SourcePath
        {
            get { return _sourcePath; }
            set { _sourcePath = value; }
        }
        public string TargetPath { get; set; }
        public string ItemName { get; set; }
        public string Action { get; set; }
        public string Remarks { get; set; }
        public string Status { get; set; }
        public string category { get; set; }
        public string WebTitle { get; set; }
        public string ListTitle { get; set; }

        public string Object { get; set; }

        /// <summary>
        /// Only five strings are set to empty; Status, category, WebTitle, ListTitle and Object
        /// start null.
        /// </summary>
        public PreValidationResults()
        {
            SourcePath = string.Empty;
            TargetPath = string.Empty;
            ItemName = string.Empty;
            Action = string.Empty;
            Remarks = string.Empty;
        }
        /// <summary>
        /// Every property except SourcePath stays null.
        /// </summary>
        public PreValidationResults(string sourcePath)
        {
            SourcePath = sourcePath;
        }

        /// <summary>
        /// Fills eight properties from the current row by column name; Status and Object are not
        /// read and keep their earlier values. A missing column makes GetOrdinal throw, and
        /// GetString expects a non-null text value.
        /// </summary>
        public void ReadEntity(DbDataReader reader)
        {
            WebTitle = reader.GetString(reader.GetOrdinal(SharePointMigrationConstants.WebTitleField()));
            ListTitle = reader.GetString(reader.GetOrdinal(SharePointMigrationConstants.ListTitleField()));
            SourcePath = reader.GetString(reader.GetOrdinal(SharePointMigrationConstants.SourcePathField()));
            TargetPath = reader.GetString(reader.GetOrdinal(SharePointMigrationConstants.TargetPathField()));
            ItemName = reader.GetString(reader.GetOrdinal(SharePointMigrationConstants.PreValidationItemNameField()));
            Action = reader.GetString(reader.GetOrdinal(SharePointMigrationConstants.ActionField()));
            Remarks = reader.GetString(reader.GetOrdinal(SharePointMigrationConstants.RemarksField()));
            category = reader.GetString(reader.GetOrdinal(SharePointMigrationConstants.CategoryField()));
        }
    }

    internal sealed class SPEntity : ISQLiteEntityReadable
    {
        /// <summary>
        /// ClientId, Created and Modified are not set here and keep Guid.Empty and
        /// DateTime.MinValue.
        /// </summary>
        public SPEntity()
        {
            ContentIndex = 0;
            SourceIndex = 0;
            WebTitle = string.Empty;
            ListTitle = string.Empty;
            ItemName = string.Empty;
            ItemId = 0;
            ItemRelativeUrl = string.Empty;
            IsFolder = false;
            ItemSize = 0;
        }

        public Guid ClientId { get; set; }

        public int ContentIndex { get; set; }

        public int SourceIndex { get; set; }

        public string WebTitle { get; set; }

        public string ListTitle { get; set; }

        public string ItemName { get; set; }

        public int ItemId { get; set; }

        public string ItemRelativeUrl { get; set; }

        public DateTime Created { get; set; }

        public DateTime Modified { get; set; }

        public bool IsFolder { get; set; }

        public long ItemSize { get; set; }

        /// <summary>
        /// Reads nine columns and leaves ClientId, Created and Modified untouched. The typed
        /// getters expect non-null values of matching type: 32-bit integers for the indexes and
        /// item id, a boolean for IsFolder and a 64-bit integer for ItemSize.
        /// </summary>
        public void ReadEntity(DbDataReader reader)
        {
            ContentIndex = reader.GetInt32(reader.GetOrdinal(SharePointMigrationConstants.ContentIndexField()));
            SourceIndex = reader.GetInt32(reader.GetOrdinal(SharePointMigrationConstants.SourceIndexField()));
            WebTitle = reader.GetString(reader.GetOrdinal(SharePointMigrationConstants.WebTitleField()));
            ListTitle = reader.GetString(reader.GetOrdinal(SharePointMigrationConstants.ListTitleField()));
            ItemName = reader.GetString(reader.GetOrdinal(SharePointMigrationConstants.ItemNameField()));
            ItemId = reader.GetInt32(reader.GetOrdinal(SharePointMigrationConstants.ItemIdField()));
            ItemRelativeUrl = reader.GetString(reader.GetOrdinal(SharePointMigrationConstants.ItemRelativeUrlField()));
            IsFolder = reader.GetBoolean(reader.GetOrdinal(SharePointMigrationConstants.IsFolderField()));
            ItemSize = reader.GetInt64(reader.GetOrdinal(SharePointMigrationConstants.ItemSizeField()));
        }
    }

    /// <summary>
    /// Same layout as SPEntity, but web and list are identified by GUID instead of title.
    /// </summary>
    internal sealed class SPItemEntity : ISQLiteEntityReadable
    {
        public SPItemEntity()
        {
            ContentIndex = 0;
            SourceIndex = 0;
            WebId = Guid.Empty;
            ListId = Guid.Empty;
            ItemName = string.Empty;
            ItemId = 0;
            ItemRelativeUrl = string.Empty;
            IsFolder = false;
            ItemSize = 0;
        }

        public Guid ClientId { get; set; }

        public int ContentIndex { get; set; }

        public int SourceIndex { get; set; }

        public Guid WebId { get; set; }

        public Guid ListId { get; set; }

        public string ItemName { get; set; }

        public int ItemId { get; set; }

        public string ItemRelativeUrl { get; set; }

        public DateTime Created { get; set; }

        public DateTime Modified { get; set; }

        public bool IsFolder { get; set; }

        public long ItemSize { get; set; }

        /// <summary>
        /// Same reads as SPEntity.ReadEntity, except WebId and ListId come from GetGuid.
        /// </summary>
        public void ReadEntity(DbDataReader reader)
        {
            ContentIndex = reader.GetInt32(reader.GetOrdinal(SharePointMigrationConstants.ContentIndexField()));
            SourceIndex = reader.GetInt32(reader.GetOrdinal(SharePointMigrationConstants.SourceIndexField()));
            WebId = reader.GetGuid(reader.GetOrdinal(SharePointMigrationConstants.WebIdField()));
            ListId = reader.GetGuid(reader.GetOrdinal(SharePointMigrationConstants.ListIdField()));
            ItemName = reader.GetString(reader.GetOrdinal(SharePointMigrationConstants.ItemNameField()));
            ItemId = reader.GetInt32(reader.GetOrdinal(SharePointMigrationConstants.ItemIdField()));
            ItemRelativeUrl = reader.GetString(reader.GetOrdinal(SharePointMigrationConstants.ItemRelativeUrlField()));
            IsFolder = reader.GetBoolean(reader.GetOrdinal(SharePointMigrationConstants.IsFolderField()));
            ItemSize = reader.GetInt64(reader.GetOrdinal(SharePointMigrationConstants.ItemSizeField()));
        }
    }

    /// <summary>
    /// Starts with zero index, empty GUID and empty strings; ReadEntity overwrites all four
    /// properties from the current row.
    /// </summary>
    internal sealed class ManifestedSharePointEntity : ISQLiteEntityReadable
    {
        public ManifestedSharePointEntity()
        {
            PackageIndex = 0;
            ListId = Guid.Empty;
            Url = string.Empty;
            State = string.Empty;
        }

        public int PackageIndex { get; set; }

        public Guid ListId { get; set; }

        public string Url { get; set; }

        public string State { get; set; }

        public void ReadEntity(DbDataReader reader)
        {
            PackageIndex = reader.GetInt32(reader.GetOrdinal(SharePointMigrationConstants.PackageIndexField()));
            ListId = reader.GetGuid(reader.GetOrdinal(SharePointMigrationConstants.ListIdField()));
            Url = reader.GetString(reader.GetOrdinal(SharePointMigrationConstants.UrlField()));
            State = reader.GetString(reader.GetOrdinal(SharePointMigrationConstants.StateField()));
        }
    }

    /// <summary>
    /// WCF client for the WS-Trust February 2005 contract; each method only forwards to the channel
    /// ClientBase builds from the given binding and address, using the Begin/End asynchronous
    /// pattern.
    /// </summary>
    internal class WSTrustFeb2005ContractClient : ClientBase<IWSTrustFeb2005Contract>, IWSTrustFeb2005Contract
    {
        public WSTrustFeb2005ContractClient(System.ServiceModel.Channels.Binding binding, EndpointAddress remoteAddress)
            : base(binding, remoteAddress) { }

        public IAsyncResult BeginIssue(System.ServiceModel.Channels.Message request, AsyncCallback callback, object state) { return Channel.BeginIssue(request, callback, state); }

        public System.ServiceModel.Channels.Message EndIssue(IAsyncResult asyncResult) { return Channel.EndIssue(asyncResult); }
    }

    internal class RequestBodyWriter : System.ServiceModel.Channels.BodyWriter
    {
        private WSTrustRequestSerializer _serializer;
        private RequestSecurityToken _rst;

        /// <summary>
        /// Passing false marks the body as not buffered, so WCF produces it by calling
        /// OnWriteBodyContents when the message is written. Only the serializer is checked for
        /// null; rst is stored as given.
        /// </summary>
        public RequestBodyWriter(WSTrustRequestSerializer serializer, RequestSecurityToken rst) : base(false)
        {
            if (null == serializer)
            {
                throw new ArgumentNullException(SharePointMigrationConstants.SerializerArgumentName());
            }
            _serializer = serializer;
            _rst = rst;
        }

        protected override void OnWriteBodyContents(System.Xml.XmlDictionaryWriter writer)
        {
            // Each write uses a new WSTrustSerializationContext.
            _serializer.WriteXml(_rst, writer, new WSTrustSerializationContext());
        }
    }
}
