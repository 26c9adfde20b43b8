Namespace Pelvera.DocKIT.Utilities.FileSystem
''' <summary>
''' Provides Interface to access the COMPS and other Custom Property file property values
''' </summary>
Public Interface IFSCustomProperties

#Region "Properties"

    ''' <summary>
    ''' Gets the Dictionary Item with Property Name and Value movement
    ''' </summary>
    ReadOnly Property GetItem() As IDictionary(Of String, Object)

    ''' <summary>
    ''' Gets the Count of Items in the Custom Properties collection
    ''' </summary>
    ReadOnly Property Count() As Integer

#End Region

#Region "Methods"

    ''' <summary>
    ''' Adds the Custom Property
    ''' </summary>
    ''' <param name="PropName">Custom Property Name</param>
    ''' <param name="Value">Custom Property Value</param>
    ''' <remarks> The Property name contains the value of the Collection Metadata seperated with | (pipe)Symbol
    ''' Properties name has COMPI_CollectionID,COMPI_Values and COMPI_Version. 
    ''' Use | (Pipe) Symbol to seperate each property value</remarks>
    Sub Add(ByVal PropName As String, ByVal Value As String)

#End Region

End Interface
End Namespace
