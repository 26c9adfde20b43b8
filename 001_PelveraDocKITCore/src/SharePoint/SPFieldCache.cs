using System;
using System.Collections.Generic;
using System.Collections.Concurrent;
using System.Linq;
using System.Xml.Linq;
using System.Xml.XPath;
using System.Web;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.SharePoint
{
  /// <summary>
  /// Holds one field's schema, read on demand from a cloned XML navigator. Most properties query
  /// the XML on every call. Only the property name, the choices, the related field and the
  /// secondary fields are cached, through Lazy values.
  /// </summary>
  public sealed class SPFieldCache
  {
    //State
    private Boolean isVersionAffected = false;
    private Boolean fillInChoice = false;
    private Boolean isLayoutsEnterpriseKeyWord = false;
    private readonly Lazy<String> propertyName
      = null;
    private readonly Lazy<List<String>> choices
      = null;
    private readonly Lazy<SPFieldCache> relatedField
      = null;
    private readonly XPathNavigator fieldNavigator = null;
    private readonly SPListCache parentListCache = null;
    /// <summary>
    /// Used as a concurrent set, where only the keys matter. The value 1 is a placeholder.
    /// </summary>
    private readonly ConcurrentDictionary<String, Int32> unresolvedChoices = null;
    private readonly Lazy<List<SPFieldCache>> secondaryFields = null;

    /// <summary>
    /// Initializes an instance of the type SPFieldCache using the specified list field
    /// meta data available in the input XML iterator.
    /// </summary>
    /// <param name="parentList">Parent <see cref="T:Pelvera.DocKIT.Core.SharePoint.SPListCache"/> instance.</param>
    public SPFieldCache(
      SPListCache parentList, XPathNavigator iterator)
    {
      parentListCache = parentList;
      // Cloned so that later moves of the caller's iterator do not shift this field's position.
      fieldNavigator = iterator.Clone();
      unresolvedChoices = new System.Collections.Concurrent.ConcurrentDictionary<
        String, Int32>();
      // Maps the internal name to the document property name and records, through
      // isVersionAffected, whether the value depends on the version. The order matters:
      // user-defined fields are checked first, so the built-in mappings below never apply to them.
      propertyName = new Lazy<String>(
        () =>
        {
          var internalName = InternalName;
          if (IsUserDefined)
          {
            // Every user-defined field counts as version affected, even when its name is returned
            // unchanged.
            isVersionAffected = true;
            if (internalName.Equals(DocKITUIContent.LSPRH
              , StringComparison.InvariantCultureIgnoreCase))
              return DocKITUIContent.LSPRI;
            if (internalName.Equals(DocKITUIContent.D8PAt
              , StringComparison.InvariantCultureIgnoreCase))
              return DocKITUIContent.LSPRJ;
            if (internalName.Equals(DocKITUIContent.D8Pbr
              , StringComparison.InvariantCultureIgnoreCase))
              return DocKITUIContent.LSPRK;
            if (internalName.Equals(DocKITUIContent.D8Pbq
              , StringComparison.InvariantCultureIgnoreCase))
              return DocKITUIContent.LSPRL;
            if (internalName.Equals(DocKITUIContent.D8Pbp
              , StringComparison.InvariantCultureIgnoreCase))
              return DocKITUIContent.D8Pbs;
            return internalName;
          }
          // Set before the comparisons so that every mapped built-in name returns with the flag
          // true. Only an unmatched name reaches the reset to false below.
          isVersionAffected = true;
          if (internalName.Equals(DocKITUIContent.D8Pbm
            , StringComparison.InvariantCultureIgnoreCase)
              || internalName.Equals(DocKITUIContent.D8Pbu
            , StringComparison.InvariantCultureIgnoreCase))
            return DocKITUIContent.D8Pbv;
          else if (internalName.Equals(DocKITUIContent.D8Pbn
            , StringComparison.InvariantCultureIgnoreCase)
              || internalName.Equals(DocKITUIContent.D8Pbi
            , StringComparison.InvariantCultureIgnoreCase))
            return DocKITUIContent.LSPS4;
          else if (internalName.Equals(DocKITUIContent.LSPN3
            ,StringComparison.InvariantCultureIgnoreCase)
              || internalName.Equals(DocKITUIContent.D8Pbj
            , StringComparison.InvariantCultureIgnoreCase))
            return DocKITUIContent.LSPS3;
          else if (internalName.Equals(DocKITUIContent.D8Pbw
            ,StringComparison.InvariantCultureIgnoreCase)
              || internalName.Equals(DocKITUIContent.D8Pbk
            , StringComparison.InvariantCultureIgnoreCase))
            return DocKITUIContent.LSPS1;
          else if (internalName.Equals(DocKITUIContent.LSPN2
            , StringComparison.InvariantCultureIgnoreCase)
              || internalName.Equals(DocKITUIContent.LSPN1
            , StringComparison.InvariantCultureIgnoreCase)
                || internalName.Equals(DocKITUIContent.D8Pbf
            , StringComparison.InvariantCultureIgnoreCase)
                || internalName.Equals(DocKITUIContent.D8Pbx
            , StringComparison.InvariantCultureIgnoreCase))
            return DocKITUIContent.D8Pbo;
          else if (internalName.Equals(DocKITUIContent.D8Pbl
            , StringComparison.InvariantCultureIgnoreCase))
            return DocKITUIContent.D8Pbz;
          else if (internalName.Equals(DocKITUIContent.LSPRM
            ,StringComparison.InvariantCultureIgnoreCase))
            return DocKITUIContent.LSPRN;
          else if (internalName.Equals(DocKITUIContent.D8Pbt
            , StringComparison.InvariantCultureIgnoreCase))
            return DocKITUIContent.LSPRO;
          else if (internalName.Equals(DocKITUIContent.LSPa8
            , StringComparison.InvariantCultureIgnoreCase))
            return DocKITUIContent.LSPbH;
          else if (internalName.Equals(DocKITUIContent.D8Pby
            , StringComparison.InvariantCultureIgnoreCase))
            return DocKITUIContent.D8Pby;
          else if (internalName.Equals(DocKITUIContent.D8Pbq
            , StringComparison.InvariantCultureIgnoreCase))
            return DocKITUIContent.LSPRL;
          else if (internalName.Equals(DocKITUIContent.D8Pbp
            , StringComparison.InvariantCultureIgnoreCase))
            return DocKITUIContent.D8Pbs;
          // An unmapped built-in field keeps its internal name but is not version affected.
          isVersionAffected = false;
          return internalName;
        }
      );
      // Reading Choices also sets fillInChoice as a side effect. FillInChoice can therefore change
      // after the first access to Choices if the node is present.
      choices = new Lazy<List<String>>(
        () =>
        {
          XPathNavigator fillInChoiceIterator = fieldNavigator.SelectSingleNode(
            DocKITUIContent.D8Pao
            , SPOnlineClaimsContext.DefaultNamespaces);
          if (fillInChoiceIterator != null)
            fillInChoice = fillInChoiceIterator.ValueAsBoolean;
          XPathNavigator choicesIterator = fieldNavigator.SelectSingleNode(DocKITUIContent.D8Pap
            , SPOnlineClaimsContext.DefaultNamespaces);
          if (choicesIterator != null)
          {
            List<String> choiceList = new List<String>();
            XPathNodeIterator choiceIterator = choicesIterator.Select(
              DocKITUIContent.D8Paq,
              SPOnlineClaimsContext.DefaultNamespaces);
            foreach (XPathNavigator choiceEntry in choiceIterator)
            { choiceList.Add(choiceEntry.Value); }
            return choiceList;
          }
          // Null, not an empty list, when the schema has no choices node, so callers must check
          // for null.
          return null;
        }
      );

      // Only these two field types get a related field resolved by id, and only they read the
      // fill-in and keyword flags up front. For a type that matches neither branch, relatedField
      // stays null and RelatedFieldCache throws a NullReferenceException.
      if (FieldType.Equals(DocKITUIContent.D8Paî)
              || FieldType.Equals(DocKITUIContent.D8Paí)      )
      {
        // EnsureAvailability is applied before ValueAsBoolean, so a missing node is handled there
        // rather than causing a null dereference on this line.
        fillInChoice = fieldNavigator.SelectSingleNode(DocKITUIContent.LSPg2
          , SPOnlineClaimsContext.DefaultNamespaces)
          .EnsureAvailability(DocKITUIContent.LSPg3).ValueAsBoolean;
        isLayoutsEnterpriseKeyWord = fieldNavigator.SelectSingleNode(DocKITUIContent.LSPg4
          , SPOnlineClaimsContext.DefaultNamespaces)
          .EnsureAvailability(DocKITUIContent.LSPg5).ValueAsBoolean;
        if (isLayoutsEnterpriseKeyWord)
        { 
          LogService.ActiveLogWriter.WriteLine(Guid.Empty
          , DocKITUIContent.KMT3m, DocKITUIContent.Wa32F
          ,new []{DocKITUIContent.LSPg6,InternalName,FieldType});
        }
        
        // The related field is looked up by id in the parent list. The lookup runs only once and
        // its result, including null, is cached.
        relatedField = new Lazy<SPFieldCache>(
          () =>
          {
            var id = fieldNavigator.SelectSingleNode(
              DocKITUIContent.D8Pay, SPOnlineClaimsContext.DefaultNamespaces)
              .EnsureAvailability(DocKITUIContent.LSPg8)
              .GetNodeValueOrEmpty();
            return parentListCache.GetFieldById(id);
          }
        );
      }

      // For this type the related field and the secondary fields both come from an XML fragment
      // stored as text in the field schema. For any other type, secondaryFields is null and
      // SecondaryFields throws on access.
      if (FieldType.Equals(DocKITUIContent.D8Pbe))
      {
        relatedField = new Lazy<SPFieldCache>(
          () =>
          {
            // The node's text is itself an XML element, so it is parsed again. If the node is
            // missing, reading Value throws. If an attribute is missing, reading its Value throws
            // as well.
            var asXElement = XElement.Parse(fieldNavigator.SelectSingleNode(
              DocKITUIContent.D8Pba,SPOnlineClaimsContext.DefaultNamespaces).Value);
            var internalName = asXElement.Attribute(DocKITUIContent.LSPh1).Value;
            // These three properties are set only as a side effect of resolving RelatedFieldCache.
            // Until that Lazy runs, they stay null.
            LobEntityNamespace = asXElement.Attribute(DocKITUIContent.LSPh2).Value;
            LobEntityName = asXElement.Attribute(DocKITUIContent.LSPh3).Value;
            BdcField = asXElement.Attribute(DocKITUIContent.D8Pbb).Value;
            return parentListCache.GetFieldByInternalName(internalName);
          }
        );
        secondaryFields = new Lazy<List<SPFieldCache>>(
          () =>
          {
            var asXElement = XElement.Parse(fieldNavigator.SelectSingleNode(
              DocKITUIContent.D8Pba,
                 SPOnlineClaimsContext.DefaultNamespaces).Value);
            var secondaryNamesLiteral = asXElement.Attribute(DocKITUIContent.D8Pbc).Value;
            // The names are URL-encoded and separated by spaces. For example, "A%20B C" decodes to
            // "A B C" and splits into "A", "B" and "C". Empty entries are dropped, so an empty or
            // blank literal yields an empty list.
            var allSecondaryNames = HttpUtility.UrlDecode(secondaryNamesLiteral).Split(
              new[] {' '}, StringSplitOptions.RemoveEmptyEntries);
            var secondaryFieldList = new List<SPFieldCache>();
            foreach (var secondaryName in allSecondaryNames)
            {
              // Names with no cached field are skipped, so the result can be shorter than the
              // decoded list. Matching uses ordinal, case-sensitive equality.
              var field = parentListCache
                .CachedFields.FirstOrDefault(c => c.InternalName == secondaryName);
              if (field != null)
                secondaryFieldList.Add(field);
            }
            return secondaryFieldList;
          }
        );
      }
    }

    // Properties

    /// <summary>
    /// Gets internal name of the field.
    /// </summary>
    public string InternalName
    {
      get
      {
        return fieldNavigator.SelectSingleNode(DocKITUIContent.JO2UU, SPOnlineClaimsContext.DefaultNamespaces)
          .EnsureAvailability(DocKITUIContent.JO2UW).GetNodeValueOrEmpty();
      }
    }

    /// <summary>
    /// Gets display name of the field.
    /// </summary>
    public string DisplayName
    {
      get
      {
        return fieldNavigator.SelectSingleNode(DocKITUIContent.JO2UX, SPOnlineClaimsContext.DefaultNamespaces)
          .EnsureAvailability(DocKITUIContent.LSPRH).GetNodeValueOrEmpty();
      }
    }

    /// <summary>
    /// Gets unique id of the field.
    /// </summary>
    public string ID
    {
      get
      {
        return fieldNavigator.SelectSingleNode(DocKITUIContent.Jtd33, SPOnlineClaimsContext.DefaultNamespaces)
          .EnsureAvailability(DocKITUIContent.Jtd34).Value;
      }
    }

    /// <summary>
    /// Gets SharePoint field type.
    /// </summary>
    public string FieldType
    {
      get
      {
        return fieldNavigator.SelectSingleNode(DocKITUIContent.D8Pbg, SPOnlineClaimsContext.DefaultNamespaces)
          .EnsureAvailability(DocKITUIContent.D8Pbh).GetNodeValueOrEmpty();
      }
    }

    /// <summary>
    /// Gets field type kind id.
    /// </summary>
    public Int32 FieldTypeKind
    {
      get
      {
        return fieldNavigator.SelectSingleNode(DocKITUIContent.VGPa0, SPOnlineClaimsContext.DefaultNamespaces)
          .EnsureAvailability(DocKITUIContent.VGPa1).ValueAsInt;
      }
    }

    /// <summary>
    /// Gets a Boolean value to indicate whether multiple values are allowed.
    /// </summary>
    public Boolean AllowMultipleValues
    {
      get
      {
        Boolean output = false;
        string stringVal = fieldNavigator.SelectSingleNode(DocKITUIContent.D8Pbd
          , SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
        // A missing or blank node, or text that is not a Boolean, gives false.
        if (!String.IsNullOrWhiteSpace(stringVal))
        {
          Boolean.TryParse(stringVal, out output);
          return output;
        }

        return output;
      }
    }

    /// <summary>
    /// Gets a Boolean value to indicate whether the field is from base type. 
    /// </summary>
    public Boolean FromBaseType
    {
      get
      {
        return fieldNavigator.SelectSingleNode(DocKITUIContent.LSPa5,
          SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(DocKITUIContent.LSPa6)
          .ValueAsBoolean;
      }
    }

    /// <summary>
    /// Gets a Boolean value to indicate whether the field is read only field. 
    /// </summary>
    public Boolean ReadOnlyField
    {
      get
      {
        return fieldNavigator.SelectSingleNode(DocKITUIContent.LSPN7,
          SPOnlineClaimsContext.DefaultNamespaces)
          .EnsureAvailability(DocKITUIContent.LSPa7)
          .ValueAsBoolean;
      }
    }

    /// <summary>
    /// Gets a Boolean value to indicate whether the field is user defined.
    /// </summary>
    public Boolean IsUserDefined
    {
      get
      {
        // A field counts as user defined only if it does not come from the base type, and it is
        // either of the listed type or writable.
        return !FromBaseType
          && (FieldType == DocKITUIContent.D8Pam || !ReadOnlyField);
      }
    }

    /// <summary>
    /// Gets the lookup field.
    /// </summary>
    public string LookupField
    {
      get
      {
        return fieldNavigator.SelectSingleNode(DocKITUIContent.Jtd39, SPOnlineClaimsContext.DefaultNamespaces)
          .EnsureAvailability(DocKITUIContent.Jtd310).GetNodeValueOrEmpty();
      }
    }

    /// <summary>
    /// Gets the list id of the lookup field.
    /// </summary>
    public string LookupList
    {
      get
      {
        return fieldNavigator.SelectSingleNode(DocKITUIContent.Jtd311, SPOnlineClaimsContext.DefaultNamespaces)
          .EnsureAvailability(DocKITUIContent.Jtd312).GetNodeValueOrEmpty();
      }
    }

    /// <summary>
    /// Gets the web id of the lookup field.
    /// </summary>
    public string LookupWebId
    {
      get
      {
        return fieldNavigator.SelectSingleNode(DocKITUIContent.Jtd313, SPOnlineClaimsContext.DefaultNamespaces)
          .EnsureAvailability(DocKITUIContent.Jtd314).GetNodeValueOrEmpty();
      }
    }

    /// <summary>
    /// Gets a Boolean value to indicate whether the field belongs to Lookup
    /// family.
    /// </summary>
    public Boolean BelongsToLookupFamily
    {
      get
      {
        var fieldType = FieldType;
        return fieldType == DocKITUIContent.D8Pav
          || fieldType == DocKITUIContent.D8Paw
          || fieldType == DocKITUIContent.Wa6Wj;
      }
    }

    /// <summary>
    /// Gets a Boolean value to indicate whether the field is hidden.
    /// </summary>
    public Boolean Hidden
    {
      get
      {
        return fieldNavigator.SelectSingleNode(DocKITUIContent.JO2XI, SPOnlineClaimsContext.DefaultNamespaces)
          .EnsureAvailability(DocKITUIContent.JO2XY).ValueAsBoolean;
      }
    }

    /// <summary>
    /// Gets the term store id.
    /// </summary>
    public string TermStoreId
    {
      get
      {
        return fieldNavigator.SelectSingleNode(DocKITUIContent.LSPN8, SPOnlineClaimsContext.DefaultNamespaces)
          .EnsureAvailability(DocKITUIContent.D8Pau).GetNodeValueOrEmpty();
      }
    }

    /// <summary>
    /// Gets the term set id.
    /// </summary>
    public string TermSetId
    {
      get
      {
        return fieldNavigator.SelectSingleNode(DocKITUIContent.LSPSq, SPOnlineClaimsContext.DefaultNamespaces)
          .EnsureAvailability(DocKITUIContent.LSPSr).GetNodeValueOrEmpty();
      }
    }

    /// <summary>
    /// Gets the id of the field which provides additional information
    /// on the current field.
    /// </summary>
    public string RelatedFieldId
    {
      get
      {
        return fieldNavigator.SelectSingleNode(DocKITUIContent.D8Pay, SPOnlineClaimsContext.DefaultNamespaces)
          .EnsureAvailability(DocKITUIContent.LSPg8).GetNodeValueOrEmpty();
      }
    }

    /// <summary>
    /// Gets SPS site url to which the list and field belongs.
    /// </summary>
    public string Scope
    {
      get
      {
        return fieldNavigator.SelectSingleNode(DocKITUIContent.LSPl6, SPOnlineClaimsContext.DefaultNamespaces)
          .EnsureAvailability(DocKITUIContent.LSPl7).GetNodeValueOrEmpty();
      }
    }

    /// <summary>
    /// Gets default value of the field.
    /// </summary>
    public string DefaultValue
    {
      get
      {
        // Unlike most properties, this has no availability check. A missing node yields whatever
        // GetNodeValueOrEmpty returns for null.
        return fieldNavigator.SelectSingleNode(DocKITUIContent.LSPl3, SPOnlineClaimsContext.DefaultNamespaces)
          .GetNodeValueOrEmpty();
      }
    }

    /// <summary>
    /// Gets a Boolean value indicating whether the field is a required one.
    /// </summary>
    public Boolean Required
    {
      get
      {
        // Uses the same constant for the node query and the availability check.
        return fieldNavigator.SelectSingleNode(DocKITUIContent.LSPN4, SPOnlineClaimsContext.DefaultNamespaces)
          .EnsureAvailability(DocKITUIContent.LSPN4).ValueAsBoolean;
      }
    }

    /// <summary>
    /// Gets the group name of the field.
    /// </summary>
    public string Group
    {
      get
      {
        return fieldNavigator.SelectSingleNode(DocKITUIContent.LSPl4, SPOnlineClaimsContext.DefaultNamespaces)
          .GetNodeValueOrEmpty();
      }
    }

    public string LobEntityNamespace
    { get; private set; }
    public string LobEntityName
    { get; private set; }
    public string BdcField
    { get; private set; }

    /// <summary>
    /// Gets the field which provides additional information on the current field.
    /// </summary>
    public SPFieldCache RelatedFieldCache
    {
      get
      {
        return relatedField.Value;
      }
    }

    /// <summary>
    /// Gets the secondary fields.
    /// </summary>
    public List<SPFieldCache> SecondaryFields
    {
      get
      {
        return secondaryFields.Value;
      }
    }

    /// <summary>
    /// Gets the property name attached to the item.
    /// </summary>
    public string PropertyName
    {
      get
      {
        return propertyName.Value;
      }
    }

    /// <summary>
    /// Gets the choices.
    /// </summary>
    public List<string> Choices
    {
      get
      {
        return choices.Value;
      }
    }
    
    /// <summary>
    /// Gets a Boolean value indicating whether the user can enter a custom value.
    /// </summary>
    public Boolean FillInChoice
    {
      get
      {
        return fillInChoice;
      }
    }

    /// <summary>
    /// Gets a Boolean value indicating whether the field indicates a managed
    /// meta data.
    /// </summary>
    public Boolean IsEnterpriseKeyword
    {
      get
      {
        // True only for the listed field types, when the keyword flag is set and the internal name
        // matches, ignoring case.
        return isLayoutsEnterpriseKeyWord
          && InternalName.Equals(DocKITUIContent.VSPUC
          , StringComparison.InvariantCultureIgnoreCase);
      }
    }

    /// <summary>
    /// Gets a Boolean value indicating whether the property value can
    /// be version specific.
    /// </summary>
    public Boolean DoesVersionAffect
    {
      get
      {
        // Forces the lazy property name first, because that is what sets isVersionAffected.
        // Reading the flag alone before then would always give false.
        return !String.IsNullOrWhiteSpace(PropertyName) &&
          isVersionAffected;
      }
    }

    /// <summary>
    /// Gets unresolved choice values.
    /// </summary>
    public IEnumerable<String> UnresolvedChoices
    {
      get { return unresolvedChoices.Keys; }
    }

    /// <summary>
    /// Gets a Boolean value indicating whether the Choice field contains
    /// unresolved choices.
    /// </summary>
    public Boolean DoesContainUnresolvedChoiceLiterals
    {
      get { return unresolvedChoices.Count > 0; }
    }

    /// <summary>
    /// Gets the parent list <see cref="T:Pelvera.DocKIT.Core.SharePoint.SPListCache"/> instance.
    /// </summary>
    public SPListCache ParentList
    {
      get
      {
        return parentListCache;
      }
    }

    /// <summary>
    /// Adds an unresolved literal.
    /// </summary>
    public Boolean TryAddUnresolvedChoiceLiteral(String literal)
    {
      // Returns false for a duplicate literal, which is not added a second time. A null literal
      // throws ArgumentNullException.
      return unresolvedChoices.TryAdd(literal, 1);
    }

    public override string ToString()
    {
      return String.Format(DocKITUIContent.LSPl8,
        DisplayName,
        InternalName,
        FieldType);
    }
  }
}
