/*
 * Holds the metadata of one SharePoint list column, filled either from a REST response read
 * through an XPath navigator or from a field schema XmlElement. The navigator constructors copy
 * scalar values into fields through LoadFieldPropertiesUsingREST. They defer the property-name
 * mapping, the choices, and the related and secondary fields to Lazy initializers that read the
 * same cloned navigator on first access. Some of these lazies write shared state as a side effect:
 * the property-name lazy sets the flag behind DoesVersionAffect, the choices lazy may set
 * FillInChoice, and the LOB related-field lazy sets the LOB entity properties. Related and
 * secondary fields are resolved through the parent list cache when those properties are first
 * read. A concurrent set lets callers record choice literals, and duplicates are ignored.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Xml;
using System.Xml.Linq;
using System.Xml.XPath;
using Core.SharePoint;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Dockit.Planner.Core.Utilities;
using SPClaimsContext = Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext;
using SPListCache = Pelvera.DocKIT.Core.SharePoint.SPListCache;
using ListFieldCache = Pelvera.DocKIT.Core.SharePoint.SPFieldCache;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// One cached column definition; most of its state is written during construction and exposed
    /// through internal read-only properties.
    /// </summary>
    public sealed class SPFieldCache
    {
        private string _sourceID;
        private string _internalName;
        private string _displayName;
        private string _id;
        private string _fieldType;
        private string _fieldTypeKind;
        private bool _allowMultipleValues;
        private bool _fromBaseType;
        private bool _readOnlyField;
        private bool _isUserDefined;
        private string _lookupField;
        private string _lookupList;
        private string _lookupWebId;
        private bool _belongsToLookupFamily;
        private bool _hidden;
        private string _termStoreId;
        private string _termSetId;
        private string _relatedFieldId;
        private string _scope;
        private string _defaultValue;
        private bool _required;
        private string _group;
        private string _lobEntityNamespace;
        private string _lobEntityName;
        private string _bcsField;
        /// <summary>
        /// Backs PropertyName; running it also decides _doesVersionAffect, so that flag is
        /// meaningful only after the first PropertyName read.
        /// </summary>
        private readonly Lazy<string> _propertyNameInitializer;
        /// <summary>
        /// Backs Choices; running it can overwrite _fillInChoice from the column's FillIn
        /// attribute.
        /// </summary>
        private readonly Lazy<List<string>> _choicesInitializer;
        /// <summary>
        /// Assigned only for managed-metadata, multi-value taxonomy and LOB column types, each with
        /// its own way of finding the related column.
        /// </summary>
        private readonly Lazy<ListFieldCache> _relatedFieldInitializer;
        /// <summary>
        /// A private clone of the caller's navigator, so later moves of the caller's iterator do
        /// not shift the node that the lazies read.
        /// </summary>
        private readonly XPathNavigator _navigator;
        private readonly SPListCache _parentList;
        /// <summary>
        /// Used as a concurrent set: only the keys are read, and the stored int value is never
        /// consulted.
        /// </summary>
        private readonly ConcurrentDictionary<string, int> _unresolvedChoiceLiterals;
        /// <summary>
        /// Assigned only for LOB columns; it holds the secondary columns named in the display-name
        /// XML.
        /// </summary>
        private readonly Lazy<List<ListFieldCache>> _secondaryFieldInitializer;
        /// <summary>
        /// Set only by the XmlElement constructor.
        /// </summary>
        private SPClaimsContext _context;
        private bool _doesVersionAffect;
        private bool _fillInChoice;
        private bool _isKeyword;
        
        internal SPFieldCache(SPListCache parentList, XPathNavigator iterator)
        {
            _parentList = parentList;
            // The clone must be taken before LoadFieldPropertiesUsingREST and the lazies run,
            // because all of them query _navigator.
            _navigator = iterator.Clone();
            _unresolvedChoiceLiterals = new ConcurrentDictionary<string, int>();
            // This runs before FieldType is tested below, so the type checks depend on it having
            // loaded _fieldType. If that load fails, the error is logged and rethrown.
            LoadFieldPropertiesUsingREST();

            // Maps the internal name to a version property name and records whether it affects
            // versions. For a user-defined column named like SPConstants.FileRef the result is
            // VERSION_FILEREF and the flag is true. For a base column named like
            // SPConstants.Author it is VERSION_AUTHOR with the flag true. A base column that
            // matches nothing keeps its own name with the flag false. All comparisons ignore case.
            _propertyNameInitializer = new Lazy<string>(() =>
            {
                var internalName = InternalName;
                // User-defined columns always count as version-affecting, even when the name falls
                // through and is returned unchanged.
                if (IsUserDefined)
                {
                    _doesVersionAffect = true;
                    if (internalName.Equals(SPConstants.ModifiedBy, StringComparison.InvariantCultureIgnoreCase))
                    {
                        return SPConstants.VERSION_MODIFIEDBY;
                    }
                    if (internalName.Equals(SPConstants.ModifiedTime, StringComparison.InvariantCultureIgnoreCase))
                    {
                        return SPConstants.VERSION_MODIFIEDTIME;
                    }
                    if (internalName.Equals(SPConstants.FileLeafRef, StringComparison.InvariantCultureIgnoreCase))
                    {
                        return SPConstants.VERSION_FILELEAFREF;
                    }
                    if (internalName.Equals(SPConstants.FileRef, StringComparison.InvariantCultureIgnoreCase))
                    {
                        return SPConstants.VERSION_FILEREF;
                    }
                    if (internalName.Equals(SPConstants.OriginalLocation, StringComparison.InvariantCultureIgnoreCase))
                    {
                        return SPConstants.VERSION_ORIGINALLOCATION;
                    }
                    return internalName;
                }
                // The flag is set to true before the chain of checks, so every matched branch
                // returns with it true; only the fall-through at the end resets it.
                _doesVersionAffect = true;
                if (internalName.Equals(SPConstants.Attachments, StringComparison.InvariantCultureIgnoreCase) 
                    || internalName.Equals(SPConstants.ContentType, StringComparison.InvariantCultureIgnoreCase))
                {
                    return SPConstants.VERSION_ATTACHMENTS;
                }
                else if (internalName.Equals(SPConstants.Author, StringComparison.InvariantCultureIgnoreCase)
                         || internalName.Equals(SPConstants.CreatedBy, StringComparison.InvariantCultureIgnoreCase))
                {
                    return SPConstants.VERSION_AUTHOR;
                }
                else if (internalName.Equals(SPConstants.Created, StringComparison.InvariantCultureIgnoreCase)
                         || internalName.Equals(SPConstants.Date, StringComparison.InvariantCultureIgnoreCase))
                {
                    return SPConstants.VERSION_CREATED;
                }
                else if (internalName.Equals(SPConstants.ID, StringComparison.InvariantCultureIgnoreCase)
                         || internalName.Equals(SPConstants.ID2, StringComparison.InvariantCultureIgnoreCase))
                {
                    return SPConstants.VERSION_ID;
                }
                else if (internalName.Equals(SPConstants.Modified, StringComparison.InvariantCultureIgnoreCase)
                         || internalName.Equals(SPConstants.Editor, StringComparison.InvariantCultureIgnoreCase)
                         || internalName.Equals(SPConstants.ModifiedByUser, StringComparison.InvariantCultureIgnoreCase)
                         || internalName.Equals(SPConstants.LinkFilename, StringComparison.InvariantCultureIgnoreCase))
                {
                    return SPConstants.VERSION_MODIFIED;
                }
                else if (internalName.Equals(SPConstants.Title, StringComparison.InvariantCultureIgnoreCase))
                {
                    return SPConstants.VERSION_TITLE;
                }
                else if (internalName.Equals(SPConstants.DocIcon, StringComparison.InvariantCultureIgnoreCase))
                {
                    return SPConstants.VERSION_DOCICON;
                }
                else if (internalName.Equals(SPConstants.Type, StringComparison.InvariantCultureIgnoreCase))
                {
                    return SPConstants.VERSION_TYPE;
                }
                else if (internalName.Equals(SPConstants.ProgId, StringComparison.InvariantCultureIgnoreCase))
                {
                    return SPConstants.VERSION_PROGID;
                }
                else if (internalName.Equals(SPConstants.TaskItemType, StringComparison.InvariantCultureIgnoreCase))
                {
                    return SPConstants.TaskItemType;
                }
                else if (internalName.Equals(SPConstants.FileRef, StringComparison.InvariantCultureIgnoreCase))
                {
                    return SPConstants.VERSION_FILEREF;
                }
                else if (internalName.Equals(SPConstants.OriginalLocation, StringComparison.InvariantCultureIgnoreCase))
                {
                    return SPConstants.VERSION_ORIGINALLOCATION;
                }
                // Reached only when no name matched, so this column's property name is its own
                // internal name and it does not affect versions.
                _doesVersionAffect = false;
                return internalName;
            });

            // Choices is null when the column has no Choices element and an empty list when the
            // element exists but has no Choice children.
            _choicesInitializer = new Lazy<List<string>>(() =>
            {
                // The FillIn attribute is read here only when the node exists, so an absent
                // attribute leaves any earlier _fillInChoice value untouched.
                var fillInChoice = _navigator.SelectSingleNode(SPConstants.XPATH__ATTRIBUTE__FILLIN, SPClaimsContext.DefaultNamespaces);
                if (fillInChoice != null)
                {
                    _fillInChoice = fillInChoice.ValueAsBoolean;
                }

                var choicesNode = _navigator.SelectSingleNode(SPConstants.XPATH__ELEMENT__CHOICES, SPClaimsContext.DefaultNamespaces);
                if (choicesNode != null)
                {
                    var choices = new List<string>();
                    var choiceColleciton = choicesNode.Select(SPConstants.XPATH__ELEMENT__CHOICE, SPClaimsContext.DefaultNamespaces);
                    // Choice values keep document order, and duplicates are kept as they appear.
                    foreach (XPathNavigator choice in choiceColleciton)
                    {
                        choices.Add(choice.Value);
                    }
                    return choices;
                }
                return null;
            });

            // FieldType was loaded by LoadFieldPropertiesUsingREST above, so this test sees the
            // REST type string.
            if(FieldType.Equals(SPConstants.FIELDTYPE_MANAGEDMETADATA) || FieldType.Equals(SPConstants.FIELDTYPE_MULTIVALUETAXONOMYFIELD))
            {
                // For taxonomy columns both flags are read eagerly, unlike the choices lazy, so
                // FillInChoice is available without first touching Choices.
                _fillInChoice = _navigator.SelectSingleNode(SPConstants.XPATH__ELEMENT__FILLIN, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.ATTRIBUTE_FILLINCHOICE).ValueAsBoolean;
                _isKeyword = _navigator.SelectSingleNode(SPConstants.XPATH__ELEMENT__ISKEYWORD, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.XPATH__ATTRIBUTE__ISKEYWORD).ValueAsBoolean;
                if (_isKeyword)
                {
                    // Logs each column that carries the keyword flag, with its internal name and
                    // type.
                    LogService.ActiveLogWriter.WriteLine(Guid.Empty, SPConstants.LOG_CATEGORY, SPConstants.LOG_ACTION, "Enterprise", InternalName, FieldType);
                }
                // The related column of a taxonomy column is found by ID in the parent list, and
                // only when RelatedFieldCache is first read.
                _relatedFieldInitializer = new Lazy<ListFieldCache>(() =>
                {
                    var relatedFieldId = _navigator.SelectSingleNode(SPConstants.XPATH__ELEMENT__RELATED, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.XPATH__ATTRIBUTE__RELATED).GetNodeValueOrEmpty();
                    return _parentList.GetFieldById(relatedFieldId);
                });
            }
            // A separate if rather than else-if; a LOB type string cannot match the taxonomy
            // branch, so at most one branch assigns _relatedFieldInitializer.
            if (FieldType.Equals(SPConstants.FIELDTYPE_LOB))
            {
                // The display-name node's text is parsed as an XML element whose attributes name
                // the primary column and the LOB entity. Parsing it also sets LobEntityNamespace,
                // LobEntityName and BdcField.
                _relatedFieldInitializer = new Lazy<ListFieldCache>(() =>
                {
                    var xml = XElement.Parse(_navigator.SelectSingleNode(SPConstants.XPATH__ELEMENT__DISPLAYNAME, SPClaimsContext.DefaultNamespaces).Value);
                    var primaryName = xml.Attribute(SPConstants.ATTRIBUTE_NAME).Value;
                    LobEntityNamespace = xml.Attribute(SPConstants.ATTRIBUTE_LOB_NAMESPACE).Value;
                    LobEntityName = xml.Attribute(SPConstants.ATTRIBUTE_LOB_NAME).Value;
                    BdcField = xml.Attribute(SPConstants.ATTRIBUTE_LOB_FIELD).Value;
                    // The primary column is looked up by internal name, not by ID as in the
                    // taxonomy branch.
                    return _parentList.GetFieldByInternalName(primaryName);
                });
                _secondaryFieldInitializer = new Lazy<List<ListFieldCache>>(() =>
                {
                    // The display-name XML is parsed again here, independent of the related-field
                    // lazy, so either lazy can run first.
                    var xml = XElement.Parse(_navigator.SelectSingleNode(SPConstants.XPATH__ELEMENT__DISPLAYNAME, SPClaimsContext.DefaultNamespaces).Value);
                    // The secondary-names attribute is URL-decoded and then split on spaces,
                    // dropping empty entries. For example, "A%20B" decodes to "A B" and yields A
                    // and B, and a double space yields no empty name.
                    var names = HttpUtility.UrlDecode(xml.Attribute(SPConstants.ATTRIBUTE_SECONDARY).Value).Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                    var fields = new List<ListFieldCache>();
                    foreach (var secondaryName in names)
                    {
                        // Exact, case-sensitive match on internal name against the parent's cached
                        // columns; a name with no match is skipped, so the list can be shorter
                        // than the names given.
                        var field = _parentList.CachedFields.FirstOrDefault(f => f.InternalName == secondaryName);
                        if (field != null)
                        {
                            fields.Add(field);
                        }
                    }
                    return fields;
                });
            }
        }

        /// <summary>
        /// Builds the column from a schema XmlElement instead of a REST navigator. It sets none of
        /// the navigator, parent list or lazy initializers, so only the plain value properties
        /// apply to columns built this way.
        /// </summary>
        internal SPFieldCache(SPClaimsContext context, XmlElement fieldNode)
        {
            _context = context;
            // Starts as an empty string so the root-web comparison and the lookup-list
            // self-substitution below have a non-null value to use.
            _sourceID = string.Empty;
            if (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_SOURCEID))
            {
                _sourceID = fieldNode.Attributes[SPConstants.ATTRIBUTE_SOURCEID].Value;
            }
            if (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_ID) )
            {
                _id = fieldNode.Attributes[SPConstants.ATTRIBUTE_ID].Value;
            }
            if (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_FROMBASETYPE))
            {
                _fromBaseType = Convert.ToBoolean(fieldNode.Attributes[SPConstants.ATTRIBUTE_FROMBASETYPE].Value);
            }
            else
            {
                _fromBaseType = string.Equals(_sourceID, SPConstants.SOURCE_ID_ROOT_WEB, StringComparison.InvariantCultureIgnoreCase);
            }
            if (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_GROUP))
            {
                _group = fieldNode.Attributes[SPConstants.ATTRIBUTE_GROUP].Value;
            }
            if (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_HIDDEN))
            {
                _hidden = Convert.ToBoolean(fieldNode.Attributes[SPConstants.ATTRIBUTE_HIDDEN].Value);
            }
            // Type, InternalName and DisplayName are read without a HasAttribute check, so the
            // schema element must carry them.
            _fieldType = fieldNode.Attributes[SPConstants.ATTRIBUTE_TYPE].Value;
            // The indexer returns the first child element with that name or null; the name check
            // then confirms the match before InnerText is taken.
            dynamic defaultNode = fieldNode[SPConstants.CONTAINER_ELEMENT_DEFAULT];
            if (defaultNode != null && defaultNode.Name == SPConstants.CONTAINER_ELEMENT_DEFAULT)
            {
                _defaultValue = defaultNode.InnerText;
            }
            if (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_READONLY))
            {
                _readOnlyField = Convert.ToBoolean(fieldNode.Attributes[SPConstants.ATTRIBUTE_READONLY].Value);
            }
            _internalName = fieldNode.Attributes[SPConstants.ATTRIBUTE_INTERNALNAME].Value;
            _displayName = fieldNode.Attributes[SPConstants.ATTRIBUTE_DISPLAYNAME].Value;
            if (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_REQUIRED))
            {
                _required = Convert.ToBoolean(fieldNode.Attributes[SPConstants.ATTRIBUTE_REQUIRED].Value);
            }
            // This attribute value can be replaced further down by a FillInChoice customization
            // entry on taxonomy columns, because that loop runs later.
            if (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_FILLIN))
            {
                _fillInChoice = Convert.ToBoolean(fieldNode.Attributes[SPConstants.ATTRIBUTE_FILLIN].Value);
            }
            if (_fieldType == SPConstants.FIELDTYPE_LOOKUP || _fieldType == SPConstants.FIELDTYPE_LOOKUPMULTI || _fieldType == SPConstants.FIELDTYPE_DEPENDANTLOOKUP)
            {
                if (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_LOOKUPLIST))
                {
                    _lookupList = fieldNode.Attributes[SPConstants.ATTRIBUTE_LOOKUPLIST].Value;
                }
                if (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_LOOKUPFIELD))
                {
                    _lookupField = fieldNode.Attributes[SPConstants.ATTRIBUTE_LOOKUPFIELD].Value;
                }
                // A lookup list marked as self is replaced by this column's source ID; with no
                // LookupList attribute _lookupList stays null and the comparison is false.
                if (string.Equals(_lookupList, SPConstants.LOOKUPLIST_SELF, StringComparison.InvariantCultureIgnoreCase))
                {
                    _lookupList = _sourceID;
                }
            }
            // Taxonomy columns take their lookup list from the attribute and always use
            // SPConstants.LOOKUPFIELD_ID as the lookup field.
            if ((_fieldType == SPConstants.FIELDTYPE_MULTIVALUETAXONOMYFIELD || _fieldType == SPConstants.FIELDTYPE_MANAGEDMETADATA) && fieldNode.HasAttribute(SPConstants.ATTRIBUTE_LOOKUPLIST))
            {
                _lookupList = fieldNode.Attributes[SPConstants.ATTRIBUTE_LOOKUPLIST].Value;
                _lookupField = SPConstants.LOOKUPFIELD_ID;
                // GetElementsByTagName searches all descendants, so customization elements at any
                // depth are visited in document order.
                var utilityItemCollection = fieldNode.GetElementsByTagName(SPConstants.CONTAINER_ELEMENT_CUSTOMIZATION);
                foreach (XmlElement utilityItemNode in utilityItemCollection)
                {
                    // Each customization element names its property in a child element and gives
                    // the value in another child. Property names other than the three below are
                    // ignored, and a later entry with the same name overwrites an earlier one.
                    switch (utilityItemNode[SPConstants.ATTRIBUTE_INTERNALNAME].InnerText)
                    {
                        case SPConstants.ATTRIBUTE_SSPID:
                            _termStoreId = utilityItemNode[SPConstants.ATTRIBUTE_VALUE].InnerText.Trim();
                            break;
                        case SPConstants.ATTRIBUTE_TERMSETID:
                            _termSetId = utilityItemNode[SPConstants.ATTRIBUTE_VALUE].InnerText.Trim();
                            break;
                        case SPConstants.ATTRIBUTE_FILLINCHOICE:
                            _fillInChoice = Convert.ToBoolean(utilityItemNode[SPConstants.ATTRIBUTE_VALUE].InnerText.Trim());
                            break;
                    }
                }
            }
            // LOB entity values are read from attributes here, straight into the backing fields.
            if (_fieldType == SPConstants.FIELDTYPE_LOB)
            {
                if (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_LOB_NAME))
                {
                    _lobEntityName = fieldNode.Attributes[SPConstants.ATTRIBUTE_LOB_NAME].Value;
                }
                if (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_LOB_NAMESPACE))
                {
                    _lobEntityNamespace = fieldNode.Attributes[SPConstants.ATTRIBUTE_LOB_NAMESPACE].Value;
                }
                if (fieldNode.HasAttribute(SPConstants.ATTRIBUTE_LOB_FIELD))
                {
                    _bcsField = fieldNode.Attributes[SPConstants.ATTRIBUTE_LOB_FIELD].Value;
                }
            }
        }

        /// <summary>
        /// Use LoadFieldPropertiesUsingREST() when migrating the codebase to REST counterpart.
        /// This constructor is to let develop new stream lined classes that uses REST.
        /// </summary>
        internal SPFieldCache(XPathNavigator iterator)
        {
            _navigator = iterator.Clone();
            LoadFieldPropertiesUsingREST();
        }

        /// <summary>
        /// Use this method when migrating the codebase to REST counterpart.
        /// This is to load metadata of the column using REST APIs.
        /// </summary>
        public void LoadFieldPropertiesUsingREST()
        {
            // Any failure is logged and then rethrown to the caller.
            try
            {
                // Each required property is read through EnsureAvailability with its property
                // name. DefaultValue and Group skip that call, so their absence is handled only by
                // GetNodeValueOrEmpty.
                _internalName = _navigator.SelectSingleNode(SPConstants.REST__XPATH__INTERNALNAME, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.REST__PROPERTY__INTERNALNAME).GetNodeValueOrEmpty();
                _displayName = _navigator.SelectSingleNode(SPConstants.REST__XPATH__DISPLAYNAME, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.REST__PROPERTY__DISPLAYNAME).GetNodeValueOrEmpty();
                _id = _navigator.SelectSingleNode(SPConstants.REST__XPATH__ID, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.REST__PROPERTY__ID).Value;
                _fieldType = _navigator.SelectSingleNode(SPConstants.REST__XPATH__TYPEASSTRING, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.REST__PROPERTY__TYPEASSTRING).GetNodeValueOrEmpty();
                _fieldTypeKind = _navigator.SelectSingleNode(SPConstants.REST__XPATH__FIELDTYPEKIND, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.REST__PROPERTY__FIELDTYPEKIND).GetNodeValueOrEmpty();
                _allowMultipleValues = IsAllowMultiplevalues();
                _fromBaseType = _navigator.SelectSingleNode(SPConstants.REST__XPATH__FROMBASETYPE, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.ATTRIBUTE_FROMBASETYPE).ValueAsBoolean;
                _readOnlyField = _navigator.SelectSingleNode(SPConstants.REST__XPATH__READONLYFIELD, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.REST__PROPERTY__READONLYFIELD).ValueAsBoolean;
                _hidden = _navigator.SelectSingleNode(SPConstants.REST__XPATH__HIDDEN, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.ATTRIBUTE_HIDDEN).ValueAsBoolean;
                // A column is user-defined when it is not from the base type and is either
                // calculated or writable. A non-base read-only calculated column gives true, a
                // non-base read-only text column gives false, and any base-type column gives
                // false.
                _isUserDefined = !FromBaseType && (FieldType == SPConstants.FIELDTYPE_CALCULATED || !ReadOnlyField);
                // Lookup properties are read only for the REST lookup type string, and the
                // lookup-family flag is computed only in this branch, so it stays false for every
                // other type.
                if (_fieldType == SPConstants.REST__FIELDTYPE_LOOKUP)
                {
                    _lookupField = _navigator.SelectSingleNode(SPConstants.REST__XPATH__LOOKUPFIELD, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.REST__PROPERTY__LOOKUPFIELD).GetNodeValueOrEmpty();
                    _lookupList = _navigator.SelectSingleNode(SPConstants.REST__XPATH__LOOKUPLIST, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.REST__PROPERTY__LOOKUPLIST).GetNodeValueOrEmpty();
                    _lookupWebId = _navigator.SelectSingleNode(SPConstants.REST__XPATH__LOOKUPWEBID, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.REST__PROPERTY__LOOKUPWEBID).GetNodeValueOrEmpty();
                    _belongsToLookupFamily = IsBelongsToLookupFamily();
                }
                // Term store, term set and related-column IDs are loaded for all three taxonomy
                // type strings; the related-column lazy in the first constructor re-reads the same
                // node.
                if (FieldType.Equals(SPConstants.FIELDTYPE_TAXONOMYFIELD) || FieldType.Equals(SPConstants.FIELDTYPE_MANAGEDMETADATA) || FieldType.Equals(SPConstants.FIELDTYPE_MULTIVALUETAXONOMYFIELD))
                {
                    _termStoreId = _navigator.SelectSingleNode(SPConstants.REST__XPATH__TERMSTOREID, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.ATTRIBUTE_SSPID).GetNodeValueOrEmpty();
                    _termSetId = _navigator.SelectSingleNode(SPConstants.REST__XPATH__TERMSETID, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.ATTRIBUTE_TERMSETID).GetNodeValueOrEmpty();
                    _relatedFieldId = _navigator.SelectSingleNode(SPConstants.XPATH__ELEMENT__RELATED, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.XPATH__ATTRIBUTE__RELATED).GetNodeValueOrEmpty();
                }
                _scope = _navigator.SelectSingleNode(SPConstants.REST__XPATH__SCOPE, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.REST__PROPERTY__SCOPE).GetNodeValueOrEmpty();
                _defaultValue = _navigator.SelectSingleNode(SPConstants.REST__XPATH__DEFAULTVALUE, SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                _required = _navigator.SelectSingleNode(SPConstants.REST__XPATH__REQUIRED, SPClaimsContext.DefaultNamespaces).EnsureAvailability(SPConstants.REST__XPATH__REQUIRED).ValueAsBoolean;
                _group = _navigator.SelectSingleNode(SPConstants.REST__XPATH__GROUP, SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                // For LOB columns the entity properties are set here as well as in the
                // related-field lazy. Both read the same display-name XML, so the values agree.
                if (_fieldType == SPConstants.FIELDTYPE_LOB)
                {
                    var xml = XElement.Parse(_navigator.SelectSingleNode(SPConstants.XPATH__ELEMENT__DISPLAYNAME, SPClaimsContext.DefaultNamespaces).Value);
                    _ = xml.Attribute(SPConstants.ATTRIBUTE_NAME).Value;
                    LobEntityNamespace = xml.Attribute(SPConstants.ATTRIBUTE_LOB_NAMESPACE).Value;
                    LobEntityName = xml.Attribute(SPConstants.ATTRIBUTE_LOB_NAME).Value;
                    BdcField = xml.Attribute(SPConstants.ATTRIBUTE_LOB_FIELD).Value;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SPConstants.LOG_CATEGORY, SPConstants.LOG_ACTION__SOMETHING_ELSE, ex.Message);
                throw;
            }
        }

        /// <summary>
        /// Reads the multi-value flag from the REST node. Empty or whitespace text gives false, and
        /// text that bool.TryParse rejects also gives false. Text such as "True" or "true" gives
        /// true, because bool.TryParse ignores case.
        /// </summary>
        public bool IsAllowMultiplevalues()
        {
            var result = false;
            var value = _navigator.SelectSingleNode(SPConstants.REST__XPATH__ALLOWMULTIVALUE, SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
            if (!string.IsNullOrWhiteSpace(value))
            {
                bool.TryParse(value, out result);
                return result;
            }
            else
            {
                return result;
            }
        }

        /// <summary>
        /// True only for the three lookup kinds. It is called after _fieldType is set, inside the
        /// REST lookup branch.
        /// </summary>
        private bool IsBelongsToLookupFamily()
        {
            switch (FieldType)
            {
                case SPConstants.FIELDTYPE_LOOKUP:
                case SPConstants.FIELDTYPE_LOOKUPMULTI:
                case SPConstants.FIELDTYPE_DEPENDANTLOOKUP:
                    return true;
                default:
                    return false;
            }
        }

        internal string SourceId => _sourceID;
        internal string InternalName => _internalName;
        internal string DisplayName => _displayName;
        internal string ID => _id;
        internal string FieldType => _fieldType;
        internal string FieldTypeKind => _fieldTypeKind;
        internal bool AllowMultipleValues => _allowMultipleValues;
        internal bool FromBaseType => _fromBaseType;
        internal bool ReadOnlyField => _readOnlyField;
        internal bool IsUserDefined => _isUserDefined;
        internal string LookupField => _lookupField;
        internal string LookupList => _lookupList;
        internal string LookupWebId => _lookupWebId;
        internal bool BelongsToLookupFamily => _belongsToLookupFamily;
        internal bool Hidden => _hidden;
        internal string TermStoreId => _termStoreId;
        internal string TermSetId => _termSetId;
        internal string RelatedFieldId => _relatedFieldId;
        internal string Scope => _scope;
        internal string DefaultValue => _defaultValue;
        internal bool Required => _required;
        internal string Group => _group;
        /// <summary>
        /// These three are set either by LoadFieldPropertiesUsingREST or by the LOB related-field
        /// lazy. The XmlElement constructor writes the separate backing fields instead, so these
        /// properties stay null for columns built that way.
        /// </summary>
        internal string LobEntityNamespace { get; private set; }
        internal string LobEntityName { get; private set; }
        internal string BdcField { get; private set; }
        /// <summary>
        /// The first read runs the type-specific resolver against the parent list; later reads
        /// return the same cached instance.
        /// </summary>
        internal ListFieldCache RelatedFieldCache => _relatedFieldInitializer.Value;
        internal List<ListFieldCache> SecondaryFields => _secondaryFieldInitializer.Value;
        internal string PropertyName => _propertyNameInitializer.Value;
        internal List<string> Choices => _choicesInitializer.Value;
        internal bool FillInChoice => _fillInChoice;
        /// <summary>
        /// True only when the keyword flag was read as true and the internal name equals the
        /// enterprise-keyword name, ignoring case.
        /// </summary>
        internal bool IsEnterpriseKeyword => _isKeyword && InternalName.Equals(SPConstants.FIELD_ENTERPRISEKEYWORD, StringComparison.InvariantCultureIgnoreCase);

        /// <summary>
        /// PropertyName is evaluated first, which runs the mapping lazy and sets _doesVersionAffect
        /// before the right side of &amp;&amp; reads it. An empty or whitespace property name gives
        /// false without checking the flag.
        /// </summary>
        internal bool DoesVersionAffect => !string.IsNullOrWhiteSpace(PropertyName) && _doesVersionAffect;

        internal IEnumerable<string> UnresolvedChoices => _unresolvedChoiceLiterals.Keys;

        /// <summary>
        /// True once any literal has been added through TryAddUnresolvedChoiceLiteral.
        /// </summary>
        internal bool DoesContainUnresolvedChoiceLiterals => _unresolvedChoiceLiterals.Count > 0;

        internal SPListCache ParentList => _parentList;
        
        /// <summary>
        /// Returns false when the literal is already recorded, so each distinct literal is stored
        /// once even under concurrent calls. A null literal makes ConcurrentDictionary throw.
        /// </summary>
        internal bool TryAddUnresolvedChoiceLiteral(string literal)
        {
            return _unresolvedChoiceLiterals.TryAdd(literal, 1);
        }

        public override string ToString()
        {
            // Formats display name, internal name and type in that order with the shared format
            // string.
            return string.Format(SPConstants.ToStringFormat, DisplayName, InternalName, FieldType);
        }

    }
}
