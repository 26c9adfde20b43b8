Namespace Pelvera.DocKIT.Utilities.RequestManagement
''' <summary>
''' Represents Sharepoint website template 
''' </summary>
Public Class Templates
    ''' <summary>
    ''' Get or set the name of template 
    ''' </summary>
    Public TemplateName As String

    ''' <summary>
    ''' Get or set the title of template
    ''' </summary>
    Public TemplateTitle As String


    ''' <summary>
    ''' Get or set the description of template
    ''' </summary>
    Public TemplateDescription As String


    ''' <summary>
    ''' All three fields stay Nothing until assigned.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Creates an instance of the Templates class and assigning the value for the class members
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal title As String, ByVal description As String)
        ' Values are stored as given, with no checks, so Nothing or empty strings are kept.
        Me.TemplateName = name
        Me.TemplateTitle = title
        Me.TemplateDescription = description
    End Sub
End Class
''' <summary>
''' Represents the Sharepoint list template
''' </summary>
Public Class ListTemplate
    ''' <summary>
    ''' Get or set the title of the list
    ''' </summary>
    Public TemplateDisplayName As String


    ''' <summary>
    ''' Get or set the type of the list template
    ''' </summary>
    Public TemplateType As Integer
    ''' <summary>
    ''' Get or set the name of the list template
    ''' </summary>
    Public TemlateName As String
    ''' <summary>
    ''' Get or set the base type of the list template
    ''' </summary>
    Public TemplateBaseType As String
    ''' <summary>
    ''' Get or set the feature identifier of the list template
    ''' </summary>
    Public TemplateFeatureId As String

    ''' <summary>
    ''' Leaves TemplateType at 0 and every string field at Nothing, so callers reading a default
    ''' instance must handle 0 and Nothing.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Creates an instance of ListTemplate class and assigning values to the member variables
    ''' </summary>
    Public Sub New(ByVal type As Integer, ByVal displayName As String, ByVal name As String, ByVal baseType As String, ByVal featureId As String)
        ' The parameter order differs from the field order: type comes first, then display name,
        ' name, base type and feature identifier.
        Me.TemplateType = type
        Me.TemplateDisplayName = displayName
        Me.TemlateName = name
        Me.TemplateBaseType = baseType
        Me.TemplateFeatureId = featureId
    End Sub
End Class
End Namespace
