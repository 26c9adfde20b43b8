Imports Microsoft.SharePoint.Client
Imports System.Xml


Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Class to hold the external content details.
    ''' </summary>
    Public Class ExternalDetails
        ''' <summary>
        ''' Entity Name.
        ''' </summary>
        Public EntityName As String = String.Empty
        ''' <summary>
        ''' Entity Namespace.
        ''' </summary>
        Public EntityNamespace As String = String.Empty
        ''' <summary>
        ''' SystemInstance.
        ''' </summary>
        Public SystemInsance As String = String.Empty
        ''' <summary>
        ''' Takes the secondary fields of external source.
        ''' </summary>
        Public SecondaryFields As String()
        ''' <summary>
        ''' Internal name of the lookup column.
        ''' </summary>
        Public BdcField As String

        ''' <summary>
        ''' Default Constructor.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Parameterized Constructor.
        ''' </summary>
        ''' <param name="entityName">Entity Name.</param>
        ''' <param name="entityNamespace">Entity Namespace.</param>
        ''' <param name="systemInstance">System Instance Name.</param>
        ''' <param name="secondaryFields">Secondary fields.</param>
        ''' <param name="bdcField">BDC Field(Title/Title_user).</param>
        Public Sub New(ByVal entityName As String, ByVal entityNamespace As String, ByVal systemInstance As String, ByVal secondaryFields As String(), ByVal bdcField As String)
            ' Each argument replaces the String.Empty default, so passing Nothing leaves the field
            ' Nothing rather than empty.
            Me.EntityName = entityName
            Me.EntityNamespace = entityNamespace
            ' The systemInstance argument is stored in the field named SystemInsance, so readers
            ' must use that name.
            Me.SystemInsance = systemInstance
            ' The array is kept as passed, not copied, so later changes by the caller show here.
            ' Nothing stays Nothing.
            Me.SecondaryFields = secondaryFields
            Me.BdcField = bdcField
        End Sub

    End Class

    ''' <summary>
    ''' Class to hold the schema display view and the content type details. 
    ''' </summary>
    Public Class ColumnDetails
        ''' <summary>
        ''' For Containing schema.
        ''' </summary>
        Public Schema As XmlElement
        ''' <summary>
        ''' Takes Default view.
        ''' </summary>
        Public DefaultView As String
        ''' <summary>
        ''' Takes Content Type.
        ''' </summary>
        Public ContentType As String

        ''' <summary>
        ''' Default Constructor.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Parameterized Constructor.
        ''' </summary>
        ''' <param name="schema">Schema.</param>
        ''' <param name="defaultView">Default View.</param>
        ''' <param name="contentType">Content Type.</param>
        Public Sub New(ByVal schema As XmlElement, ByVal defaultView As String, ByVal contentType As String)
            ' The XmlElement is kept as passed, so edits to that node elsewhere change this
            ' schema. After the default constructor all three fields are Nothing.
            Me.Schema = schema
            Me.DefaultView = defaultView
            Me.ContentType = contentType
        End Sub

    End Class


    ''' <summary>
    ''' Class for storing Taxonomy column settings including Term Stores, Term Set and Taxocategories group
    ''' </summary>
    Public Class TaxonomyDetails
        ''' <summary>
        ''' Term Store Name.
        ''' </summary>
        Public TermStoreName As String = String.Empty
        ''' <summary>
        ''' Term Set name.
        ''' </summary>
        Public TermSetName As String = String.Empty
        ''' <summary>
        ''' TermSetGUID
        ''' </summary>
        Public TermSetGUID As String = String.Empty
        ''' <summary>
        ''' TaxonomyGroupName
        ''' </summary>
        Public TaxonomyGroupName As String = String.Empty
        ''' <summary>
        ''' TaxonomyGroupGUID.
        ''' </summary>
        Public TaxonomyGroupGUID As String = String.Empty
        ''' <summary>
        ''' TermStoreGUID.
        '''  </summary>
        Public TermStoreGUID As String = String.Empty
        ''' Takes IsOpenForCreation.
        Public IsOpenForCreation As Boolean = False

        ''' <summary>
        ''' Default Constructor.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Parameterized Constructor.
        ''' </summary>
        ''' <param name="storeName">Store Name.</param>
        ''' <param name="StoreGuid">Store Guid.</param>
        ''' <param name="taxGroupName">Taxonomy Group Name.</param>
        ''' <param name="taxGroupID">Taxonomy Group Id.</param>
        ''' <param name="tSetName">Term Set name.</param>
        ''' <param name="tSetID">Term Set Id.</param>
        ''' <param name="isOpen">Is Open for users.</param>
        Public Sub New(ByVal storeName As String, ByVal StoreGuid As String, ByVal taxGroupName As String, ByVal taxGroupID As String, ByVal tSetName As String, ByVal tSetID As String, ByVal isOpen As Boolean)

            ' Arguments come in the order store, group, set (name then GUID), while the
            ' assignments below are ordered differently. Callers must follow the parameter order,
            ' since swapping two String arguments still compiles. Nothing arguments replace the
            ' String.Empty defaults.
            Me.TermStoreName = storeName
            Me.TermStoreGUID = StoreGuid
            Me.TermSetGUID = tSetID
            Me.TermSetName = tSetName
            Me.TaxonomyGroupGUID = taxGroupID
            Me.TaxonomyGroupName = taxGroupName
            ' The default constructor leaves this False.
            Me.IsOpenForCreation = isOpen
        End Sub

    End Class

End Namespace
