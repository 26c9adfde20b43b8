' Declares the completion-event delegate types and the serializable enumerations used by
' asynchronous calls in this namespace. Each delegate fixes the signature a subscriber's method
' must have: an Object sender, and either the base AsyncCompletedEventArgs or an argument type
' named after the operation. The enumerations carry XML serialization attributes, so serialized
' messages contain their member names rather than their numbers. Option Strict Off permits late
' binding and implicit narrowing conversions throughout.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.WebPartsManagement

    ''' <summary>
    ''' This delegate's second parameter names an operation-specific argument type instead of the
    ''' base AsyncCompletedEventArgs; in this file only DeleteWebPart, SaveWebPart2 and SaveWebPart
    ''' use the base type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub AddWebPartCompletedEventHandler(ByVal sender As Object, ByVal e As AddWebPartCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub AddWebPartToZoneCompletedEventHandler(ByVal sender As Object, ByVal e As AddWebPartToZoneCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub AssociateWorkflowMarkupCompletedEventHandler(ByVal sender As Object, ByVal e As AssociateWorkflowMarkupCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub ConvertWebPartFormatCompletedEventHandler(ByVal sender As Object, ByVal e As ConvertWebPartFormatCompletedEventArgs)

    ''' <summary>
    ''' With only the base AsyncCompletedEventArgs, the handler learns whether the call failed or
    ''' was cancelled and gets back its UserState token, but receives no result value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub DeleteWebPartCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub ExecuteProxyUpdatesCompletedEventHandler(ByVal sender As Object, ByVal e As ExecuteProxyUpdatesCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub FetchLegalWorkflowActionsCompletedEventHandler(ByVal sender As Object, ByVal e As FetchLegalWorkflowActionsCompletedEventArgs)

    ''' <summary>
    ''' Serializable lets runtime serializers handle the type, and XmlTypeAttribute places it in the
    ''' service's XML namespace. XmlSerializer writes an enum value as its member name, so renaming
    ''' a member changes the text exchanged with the service and breaks parsing of values that use
    ''' the old name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://microsoft.com/sharepoint/webpartpages")> _
    Public Enum FormatConversionOption

        ''' <summary>
        ''' Because its value is 0, this is the value of any unassigned variable or field of this
        ''' type, so code that never sets the option gets export format.
        ''' </summary>
        ConvertToWebPartExportFormat = 0

        ''' <summary>
        ''' The number matters only for Integer casts in code; serialized XML carries the member
        ''' name instead.
        ''' </summary>
        ConvertToWebPartDesignerPersistenceFormat = 1
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetAssemblyMetaDataCompletedEventHandler(ByVal sender As Object, ByVal e As GetAssemblyMetaDataCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetBindingResourceDataCompletedEventHandler(ByVal sender As Object, ByVal e As GetBindingResourceDataCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetCustomControlListCompletedEventHandler(ByVal sender As Object, ByVal e As GetCustomControlListCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetDataFromDataSourceControlCompletedEventHandler(ByVal sender As Object, ByVal e As GetDataFromDataSourceControlCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetExpandedListViewXmlCompletedEventHandler(ByVal sender As Object, ByVal e As GetExpandedListViewXmlCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetFormCapabilityFromDataSourceControlCompletedEventHandler(ByVal sender As Object, ByVal e As GetFormCapabilityFromDataSourceControlCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetSafeAssemblyInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetSafeAssemblyInfoCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetWebPart2CompletedEventHandler(ByVal sender As Object, ByVal e As GetWebPart2CompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetWebPartCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebPartCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetWebPartCrossPageCompatibilityCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebPartCrossPageCompatibilityCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetWebPartPageCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebPartPageCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetWebPartPageConnectionInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebPartPageConnectionInfoCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetWebPartPageDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebPartPageDocumentCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetWebPartProperties2CompletedEventHandler(ByVal sender As Object, ByVal e As GetWebPartProperties2CompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetWebPartPropertiesCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebPartPropertiesCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetXmlDataFromDataSourceCompletedEventHandler(ByVal sender As Object, ByVal e As GetXmlDataFromDataSourceCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub RemoveWorkflowAssociationCompletedEventHandler(ByVal sender As Object, ByVal e As RemoveWorkflowAssociationCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub RenderWebPartForEditCompletedEventHandler(ByVal sender As Object, ByVal e As RenderWebPartForEditCompletedEventArgs)

    ''' <summary>
    ''' This enumeration is serializable and XML-namespaced like FormatConversionOption, but it has
    ''' a single member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://microsoft.com/sharepoint/webpartpages")> _
    Public Enum SPWebServiceBehavior

        ''' <summary>
        ''' As the only member and with value 0, Version3 is both the default and the only value
        ''' XmlSerializer can write; a cast from any other integer has no name and fails when
        ''' serialized.
        ''' </summary>
        Version3 = 0
    End Enum

    ''' <summary>
    ''' SaveWebPart2 and SaveWebPart, like DeleteWebPart, report only error, cancellation and
    ''' UserState, with no result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub SaveWebPart2CompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub SaveWebPartCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' These are three named values, serialized by name in the same XML namespace as the other
    ''' enumerations here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://microsoft.com/sharepoint/webpartpages")> _
    Public Enum Storage

        ''' <summary>
        ''' None is 0, so it is the value a Storage field holds when left unassigned.
        ''' </summary>
        None = 0

        Personal = 1

        ''' <summary>
        ''' The brackets escape the Visual Basic keyword Shared; the member's name, and the text it
        ''' serializes as, is still Shared.
        ''' </summary>
        [Shared] = 2
    End Enum

    ''' <summary>
    ''' This delegate has the same shape as the other operation-specific ones: an Object sender plus
    ''' its own argument type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub ValidateWorkflowMarkupAndCreateSupportObjectsCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateWorkflowMarkupAndCreateSupportObjectsCompletedEventArgs)

End Namespace
