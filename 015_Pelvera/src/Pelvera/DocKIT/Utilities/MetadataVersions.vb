Imports System.Web
Namespace Pelvera.DocKIT.Utilities
''' <summary>
''' Values are set only through the constructor; New() leaves name and value as Nothing and the
''' sequence at 0.
''' </summary>
Public Class MetadataVersions

    Private _fieldName As String
    Private _fieldValue As String
    Private _sequenceID As Integer
    ''' <summary>
    ''' Only the parameterless constructor keeps this creation-time default; the other constructor
    ''' overwrites it.
    ''' </summary>
    Private _modifiedDate As DateTime = DateTime.Now
    Private _versionID As String

    Public ReadOnly Property FieldName() As String
        Get
            Return _fieldName
        End Get
    End Property

    Public ReadOnly Property FieldValue() As String
        Get
            Return _fieldValue
        End Get
    End Property

    Public ReadOnly Property SequenceID() As Integer
        Get
            Return _sequenceID
        End Get
    End Property

    'While generating version files version ID and Sequence ID are same. It is taken care whiile forming the query
    'Thus version ID is substituted with Sequence ID
    Public ReadOnly Property VersionID() As String
        Get
            Return CStr(_sequenceID)
        End Get
    End Property
    Public ReadOnly Property ModifiedDate() As DateTime
        Get
            Return _modifiedDate
        End Get
    End Property

    'Constructors
    Public Sub New()

    End Sub
    ''' <summary>
    ''' The date is only read, so ByRef never changes the caller's variable.
    ''' </summary>
    Public Sub New(ByVal fieldName As String, ByVal fieldValue As String, ByVal sequenceID As Integer, ByRef modified As DateTime)
        _fieldName = fieldName
        _fieldValue = fieldValue
        _sequenceID = sequenceID
        _modifiedDate = modified
    End Sub

End Class
End Namespace
