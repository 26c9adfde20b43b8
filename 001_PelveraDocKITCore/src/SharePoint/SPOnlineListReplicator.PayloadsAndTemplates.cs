/*
 * Builds the request payloads used to create and update a replicated SharePoint list, and turns
 * template names and field type names into the integer codes that list creation and field handling
 * use. CreateListPayload and CreateListUpdatePayload pick which source-list settings to copy from
 * the list's BaseType. Every payload variant sets ContentTypesEnabled to true and carries a
 * __metadata object whose type is the string from ata.low(). GetListTemplateType, GetFieldTypeKind
 * and the nested ParseFieldTypeKind are ordered chains of exact string comparisons that fall back
 * to a default code. The remaining members expose target identifiers held in fields shared with
 * the rest of the partial class, and define small helpers for reading field XML nodes, recording
 * lookup mappings and interpreting field type kinds.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineListReplicator
    {
        /// <summary>
        /// Returns an anonymous object whose property names become the payload keys, so renaming a
        /// property changes what is sent. The 108 check runs before the BaseType switch, so a list
        /// with that template gets the first shape whatever its BaseType.
        /// </summary>
        private object CreateListPayload(ISPListInfo list, string title, int baseTemplate, Guid TemplateFeatureId)
        {
            // This branch copies attachments, versioning and moderation but neither folder
            // creation nor minor versions. LastItemModifiedDate here and in every create shape is
            // list.LastModified formatted with the format string from ata.lox().
            if (baseTemplate == 108)
            {
                return new
                {
                    __metadata = new { type = ata.low() },
                    AllowContentTypes = list.AllowContentTypes,
                    BaseTemplate = baseTemplate,
                    TemplateFeatureId = TemplateFeatureId,
                    ContentTypesEnabled = true,
                    Description = list.Description,
                    EnableAttachments = list.EnableAttachments,
                    EnableVersioning = list.EnableVersioning,
                    EnableModeration = list.EnableModeration,
                    LastItemModifiedDate = list.LastModified.ToString(ata.lox()),
                    Title = title
                };
            }

            // Each case returns directly, so no case falls through to the next except the stacked
            // Generic and List labels.
            switch (list.BaseType)
            {
                // Generic and List share one shape. It is the only create shape that carries both
                // EnableAttachments and EnableFolderCreation.
                case BaseListType.Generic:
                case BaseListType.List:
                    {
                        return new
                        {
                            __metadata = new { type = ata.low() },
                            BaseTemplate = baseTemplate,
                            TemplateFeatureId = TemplateFeatureId,
                            AllowContentTypes = list.AllowContentTypes,
                            ContentTypesEnabled = true,
                            Description = list.Description,
                            EnableAttachments = list.EnableAttachments,
                            EnableFolderCreation = list.EnableFolderCreation,
                            EnableVersioning = list.EnableVersioning,
                            EnableModeration = list.EnableModeration,
                            LastItemModifiedDate = list.LastModified.ToString(ata.lox()),
                            Title = title
                        };
                    }
                // Calendar copies the same settings as the 108 branch, with folder creation and
                // minor versions left out.
                case BaseListType.Calendar:
                    return new
                    {
                        __metadata = new { type = ata.low() },
                        AllowContentTypes = list.AllowContentTypes,
                        BaseTemplate = baseTemplate,
                        TemplateFeatureId = TemplateFeatureId,
                        ContentTypesEnabled = true,
                        Description = list.Description,
                        EnableAttachments = list.EnableAttachments,
                        EnableVersioning = list.EnableVersioning,
                        EnableModeration = list.EnableModeration,
                        LastItemModifiedDate = list.LastModified.ToString(ata.lox()),
                        Title = title
                    };
                // XMLForm is the smallest create shape: it sends no AllowContentTypes, attachment,
                // versioning or moderation settings, only template, description, modified date and
                // title.
                case BaseListType.XMLForm:
                    return new
                    {
                        __metadata = new { type = ata.low() },
                        BaseTemplate = baseTemplate,
                        TemplateFeatureId = TemplateFeatureId,
                        ContentTypesEnabled = true,
                        Description = list.Description,
                        LastItemModifiedDate = list.LastModified.ToString(ata.lox()),
                        Title = title
                    };
                // DocumentLibrary is the only shape that sends ForceCheckout. Its
                // EnableMinorVersions key is filled from the singular list.EnableMinorVersion.
                case BaseListType.DocumentLibrary:
                    return new
                    {
                        __metadata = new { type = ata.low() },
                        BaseTemplate = baseTemplate,
                        TemplateFeatureId = TemplateFeatureId,
                        AllowContentTypes = list.AllowContentTypes,
                        ForceCheckout = list.ForceCheckout,
                        ContentTypesEnabled = true,
                        Description = list.Description,
                        EnableFolderCreation = list.EnableFolderCreation,
                        EnableMinorVersions = list.EnableMinorVersion,
                        EnableModeration = list.EnableModeration,
                        EnableVersioning = list.EnableVersioning,
                        LastItemModifiedDate = list.LastModified.ToString(ata.lox()),
                        Title = title
                    };
                // Any other BaseType gets the document library settings without ForceCheckout and
                // without attachments.
                default:
                    return new
                    {
                        __metadata = new { type = ata.low() },
                        BaseTemplate = baseTemplate,
                        TemplateFeatureId = TemplateFeatureId,
                        AllowContentTypes = list.AllowContentTypes,
                        ContentTypesEnabled = true,
                        Description = list.Description,
                        EnableFolderCreation = list.EnableFolderCreation,
                        EnableMinorVersions = list.EnableMinorVersion,
                        EnableModeration = list.EnableModeration,
                        EnableVersioning = list.EnableVersioning,
                        LastItemModifiedDate = list.LastModified.ToString(ata.lox()),
                        Title = title
                    };
            }
        }
        /// <summary>
        /// Builds a new dictionary on every call, pairing each name from ata with another name.
        /// ata.mil() and ata.miv() map to the same value, and the last entry maps ata.ike() to
        /// itself. The collection initializer calls Add, so two equal keys would throw
        /// ArgumentException the moment this method runs.
        /// </summary>
        private Dictionary<string, string> GetListTemplateNames()
        {
            return new Dictionary<string, string>
            {
                { ata.mif(),  ata.myt() },
                { ata.mig(),  ata.mip() },
                { ata.mih(),  ata.miq() },
                { ata.mii(),  ata.mir() },
                { ata.mij(),  ata.mis() },
                { ata.mik(),  ata.mit() },
                { ata.mil(),  ata.miu() },
                { ata.miv(),  ata.miu() },
                { ata.mim(),  ata.miw() },
                { ata.min(),  ata.mix() },
                { ata.mio(),  ata.miy() },
                { ata.miz(),  ata.mja() },
                { ata.ike(),  ata.ike() }
            };
        }
        /// <summary>
        /// Returns 100 for a null or empty name, a specific code for ten recognised names, and 0
        /// for any other non-empty name. For example, ata.mil() gives 111 and ata.mim() gives 102.
        /// Keys that GetListTemplateNames includes but this chain does not test, such as ata.miv(),
        /// ata.miz() and ata.ike(), come out as 0.
        /// </summary>
        private int GetListTemplateType(string templateName)
        {
            int templateType = 0;

            // Comparisons use ordinal string ==, so case or spacing differences fall through to 0.
            if (!string.IsNullOrEmpty(templateName))
            {
                if (templateName == ata.mif())
                {
                    templateType = 101;
                }
                else if (templateName == ata.mig())
                {
                    templateType = 103;
                }
                else if (templateName == ata.mih())
                {
                    templateType = 104;
                }
                else if (templateName == ata.mii())
                {
                    templateType = 121;
                }
                else if (templateName == ata.mij())
                {
                    templateType = 122;
                }
                else if (templateName == ata.mik())
                {
                    templateType = 123;
                }
                else if (templateName == ata.mil())
                {
                    templateType = 111;
                }
                else if (templateName == ata.mim())
                {
                    templateType = 102;
                }
                else if (templateName == ata.min())
                {
                    templateType = 105;
                }
                else if (templateName == ata.mio())
                {
                    templateType = 106;
                }
                else
                {
                    // The assignment repeats the initial value, so unrecognised names and names
                    // never reaching a branch agree on 0.
                    templateType = 0;
                }
            }
            else
            {
                // A missing name gets 100 rather than 0, which keeps "no template name given"
                // apart from "name not recognised".
                templateType = 100;
            }

            return templateType;
        }
        /// <summary>
        /// Builds the payload for updating an existing list. Unlike the create payloads it sends no
        /// BaseTemplate, TemplateFeatureId, LastItemModifiedDate, AllowContentTypes, attachment or
        /// moderation settings. DocumentLibrary has no case of its own here, so it takes the
        /// default shape and ForceCheckout is never sent.
        /// </summary>
        private object CreateListUpdatePayload(ISPListInfo list)
        {
            switch (list.BaseType)
            {
                case BaseListType.Generic:
                case BaseListType.List:
                    {
                        // Title falls back to list.Name only when Title is null. An empty Title is
                        // still sent as empty.
                        return new
                        {
                            __metadata = new { type = ata.low() },
                            ContentTypesEnabled = true,
                            Description = list.Description,
                            EnableFolderCreation = list.EnableFolderCreation,
                            EnableVersioning = list.EnableVersioning,
                            Title = list.Title ?? list.Name
                        };
                    }
                case BaseListType.Calendar:
                    return new
                    {
                        __metadata = new { type = ata.low() },
                        ContentTypesEnabled = true,
                        Description = list.Description,
                        EnableVersioning = list.EnableVersioning,
                        Title = list.Title ?? list.Name
                    };
                // As on creation, XMLForm sends only description and title besides the fixed keys.
                case BaseListType.XMLForm:
                    return new
                    {
                        __metadata = new { type = ata.low() },
                        ContentTypesEnabled = true,
                        Description = list.Description,
                        Title = list.Title ?? list.Name
                    };
                default:
                    return new
                    {
                        __metadata = new { type = ata.low() },
                        ContentTypesEnabled = true,
                        Description = list.Description,
                        EnableFolderCreation = list.EnableFolderCreation,
                        EnableMinorVersions = list.EnableMinorVersion,
                        EnableVersioning = list.EnableVersioning,
                        Title = list.Title ?? list.Name
                    };
            }
        }
        /// <summary>
        /// Tests the names one at a time in a fixed order and returns the code of the first exact
        /// match, from 1 to 32. ParseFieldTypeKind inside fieldTypeKindInterpreter repeats this
        /// chain and also maps ata.hxj() to 20, so edits to one chain need matching edits to the
        /// other.
        /// </summary>
        public static int GetFieldTypeKind(string type)
        {
            if (type == ata.iyz())
            {
                return 1;
            }
            if (type == ata.huj())
            {
                return 2;
            }
            if (type == ata.iyw())
            {
                return 3;
            }
            if (type == ata.iyt())
            {
                return 4;
            }
            if (type == ata.lsk())
            {
                return 5;
            }
            if (type == ata.lbs())
            {
                return 6;
            }
            if (type == ata.ivu())
            {
                return 7;
            }
            if (type == ata.iys())
            {
                return 8;
            }
            if (type == ata.iza())
            {
                return 9;
            }
            if (type == ata.izb())
            {
                return 10;
            }
            if (type == ata.hmb())
            {
                return 11;
            }
            if (type == ata.lsj())
            {
                return 12;
            }
            if (type == ata.lsl())
            {
                return 13;
            }
            if (type == ata.lsm())
            {
                return 14;
            }
            if (type == ata.lbu())
            {
                return 15;
            }
            if (type == ata.lsi())
            {
                return 16;
            }
            if (type == ata.jdl())
            {
                return 17;
            }
            if (type == ata.krg())
            {
                return 18;
            }
            if (type == ata.lsn())
            {
                return 19;
            }
            if (type == ata.hxi())
            {
                return 20;
            }
            if (type == ata.lso())
            {
                return 21;
            }
            if (type == ata.myo())
            {
                return 22;
            }
            if (type == ata.lsp())
            {
                return 23;
            }
            if (type == ata.jgm())
            {
                return 24;
            }
            // The method name here is a single Cyrillic letter and is called as it stands.
            if (type == ata.Д())
            {
                return 25;
            }
            if (type == ata.lsq())
            {
                return 26;
            }
            if (type == ata.lsr())
            {
                return 27;
            }
            if (type == ata.ivw())
            {
                return 28;
            }
            if (type == ata.lss())
            {
                return 29;
            }
            if (type == ata.lst())
            {
                return 30;
            }
            if (type == ata.ivx())
            {
                return 31;
            }
            if (type == ata.lbt())
            {
                return 32;
            }

            // Reached for null, empty or unrecognised names, so callers receive 0 rather than an
            // exception.
            return 0;

        }
        /// <summary>
        /// Reads targetWeb on every access, so it throws NullReferenceException if targetWeb is
        /// null.
        /// </summary>
        public string TargetWebId
        {
            get
            {
                return targetWeb.ID.ToString();
            }
        }
        /// <summary>
        /// Returns the same targetListUrl field as TargetListUrl below.
        /// </summary>
        public string TargetListServerRelativeUrl
        {
            get
            {
                return targetListUrl;
            }
        }
        /// <summary>
        /// Returns _listTitle as stored and does no fallback to another name.
        /// </summary>
        public string TargetListTitle => _listTitle;

        /// <summary>
        /// A new Guid is parsed from _listid on each read; an unparseable value throws FormatException
        /// here.
        /// </summary>
        public Guid TargetListId => new Guid(_listid);


        public string TargetListUrl => targetListUrl;

        /// <summary>
        /// Parses field.LookupListID into a Guid on every call, so a null value throws
        /// ArgumentNullException and a malformed one throws FormatException. Returns true only when
        /// the lookup points back at _sourceList.Id, the list being replicated.
        /// </summary>
        bool IsSelfLookup(ISPFieldInfo field)
        {
            return _sourceList.Id.Equals(new Guid(field.LookupListID));
        }

        /// <summary>
        /// Wraps one field node and answers each property with a fresh XPath query relative to it,
        /// using SPOnlineClaimsContext.DefaultNamespaces. Nothing is cached, so every read repeats
        /// the query. Each result goes through GetNodeValueOrEmpty.
        /// </summary>
        private class FieldInfoNode
        {
            readonly XPathNavigator navigator;

            public FieldInfoNode(XPathNavigator navigator)
            {
                // Cloning keeps this node fixed even if the caller moves its own navigator while
                // iterating over other nodes.
                this.navigator = navigator.Clone();
            }

            public string InternalName
            {
                get
                {
                    return navigator.SelectSingleNode(ata.ldb(), SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                }
            }

            public string DisplayName
            {
                get
                {
                    return navigator.SelectSingleNode(ata.ч(), SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                }
            }

            public string ID
            {
                get
                {
                    return navigator.SelectSingleNode(ata.л(), SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                }
            }

            public string SchemaXml
            {
                get
                {
                    return navigator.SelectSingleNode(ata.lsu(), SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                }
            }
        }

        /// <summary>
        /// Holds a target list id and target lookup field id. Both setters are private and only the
        /// constructor assigns them, so a mapping does not change once built.
        /// </summary>
        private sealed class LookupFieldMapping
        {
            public LookupFieldMapping(Guid targetListId, Guid targetLookupFieldId)
            {
                TargetListId = targetListId;
                TargetLookupFieldId = targetLookupFieldId;
            }

            public Guid TargetListId { get; private set; }

            public Guid TargetLookupFieldId { get; private set; }
        }

        private abstract partial class fieldTypeKindInterpreter
        {
            /// <summary>
            /// Subclasses implement this against Field and FieldTypeKind. It is reached through the
            /// public overload, which sets FieldTypeKind first.
            /// </summary>
            protected abstract Task InterpretAsync();

            /// <summary>
            /// Result starts as null and stays null until some code assigns it.
            /// </summary>
            protected fieldTypeKindInterpreter(ISPFieldInfo field)
            {
                Field = field;
                Result = null;
            }

            /// <summary>
            /// Order matters: FieldTypeKind must be parsed before the abstract InterpretAsync runs,
            /// so subclasses can rely on it being set.
            /// </summary>
            public Task InterpretAsync(string fieldTypeKind)
            {
                FieldTypeKind = ParseFieldTypeKind(fieldTypeKind);
                return InterpretAsync();
            }

            /// <summary>
            /// Uses the same first-match order and codes as GetFieldTypeKind, except that one extra
            /// name also yields 20.
            /// </summary>
            protected int ParseFieldTypeKind(string fieldType)
            {
                if (fieldType == ata.iyz())
                {
                    return 1;
                }
                if (fieldType == ata.huj())
                {
                    return 2;
                }
                if (fieldType == ata.iyw())
                {
                    return 3;
                }
                if (fieldType == ata.iyt())
                {
                    return 4;
                }
                if (fieldType == ata.lsk())
                {
                    return 5;
                }
                if (fieldType == ata.lbs())
                {
                    return 6;
                }
                if (fieldType == ata.ivu())
                {
                    return 7;
                }
                if (fieldType == ata.iys())
                {
                    return 8;
                }
                if (fieldType == ata.iza())
                {
                    return 9;
                }
                if (fieldType == ata.izb())
                {
                    return 10;
                }
                if (fieldType == ata.hmb())
                {
                    return 11;
                }
                if (fieldType == ata.lsj())
                {
                    return 12;
                }
                if (fieldType == ata.lsl())
                {
                    return 13;
                }
                if (fieldType == ata.lsm())
                {
                    return 14;
                }
                if (fieldType == ata.lbu())
                {
                    return 15;
                }
                if (fieldType == ata.lsi())
                {
                    return 16;
                }
                if (fieldType == ata.jdl())
                {
                    return 17;
                }
                if (fieldType == ata.krg())
                {
                    return 18;
                }
                if (fieldType == ata.lsn())
                {
                    return 19;
                }
                if (fieldType == ata.hxi())
                {
                    return 20;
                }
                // ata.hxj() and ata.hxi() both yield 20, so two distinct names end up as one field
                // type kind.
                if (fieldType == ata.hxj())
                {
                    return 20;
                }
                if (fieldType == ata.lso())
                {
                    return 21;
                }
                if (fieldType == ata.myo())
                {
                    return 22;
                }
                if (fieldType == ata.lsp())
                {
                    return 23;
                }
                if (fieldType == ata.jgm())
                {
                    return 24;
                }
                if (fieldType == ata.Д())
                {
                    return 25;
                }
                if (fieldType == ata.lsq())
                {
                    return 26;
                }
                if (fieldType == ata.lsr())
                {
                    return 27;
                }
                if (fieldType == ata.ivw())
                {
                    return 28;
                }
                if (fieldType == ata.lss())
                {
                    return 29;
                }
                if (fieldType == ata.lst())
                {
                    return 30;
                }
                if (fieldType == ata.ivx())
                {
                    return 31;
                }
                if (fieldType == ata.lbt())
                {
                    return 32;
                }

                // Any name not matched above, null included, gives 0.
                return 0;
            }
        }
    }
}
