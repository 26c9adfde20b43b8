Namespace Pelvera.DocKIT.Utilities
''' <summary>
''' Holds the name and open state of a term set. GenerateFieldSchemaAsync matches TermSetName
''' against taxonomy entries, ignoring case.
''' </summary>
Public Class TermSetInfo

    ''' <summary>
    ''' Set	name
    ''' </summary>
    ''' <remarks></remarks>
    Public TermSetName As String = ""
    ''' <summary>
    ''' Indicates whether the term set is open
    ''' </summary>
    ''' <remarks></remarks>
    Public IsOpen As Boolean = False

    ''' <summary>
    ''' Initialization
    ''' </summary>
    ''' <param name="tSetname"></param>
    ''' <param name="tsetIsOpen"></param>
    ''' <remarks></remarks>
    Public Sub New(tSetname As String, tsetIsOpen As Boolean)
        Me.TermSetName = tSetname
        Me.IsOpen = tsetIsOpen

    End Sub
End Class
End Namespace
