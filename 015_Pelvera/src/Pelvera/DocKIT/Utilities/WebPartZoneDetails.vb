' Holds a web part's placement on a page in public fields: its ID, its zone, its position within
' that zone, a title and a storage key.
Namespace Pelvera.DocKIT.Utilities
Public Class WebPartZoneDetails
  Public WebPartID As System.Guid
  Public ZoneID As String = Constants.MainContentZone
  Public ZoneIndex As Integer = 0

  Public Title As String
  Public StorageKey As System.Guid

  ''' <summary>
  ''' This constructor leaves ZoneID at the main content zone and ZoneIndex at 0.
  ''' </summary>
  Public Sub New()
  End Sub

  Public Sub New(ByVal webPartID As System.Guid, ByVal zoneId As String, ByVal zoneIndex As Integer, _
                 ByVal title As String, ByVal storageKey As System.Guid)
    Me.WebPartID = webPartID
    Me.ZoneID = zoneId
    Me.ZoneIndex = zoneIndex
    Me.Title = title
    Me.StorageKey = storageKey

  End Sub

End Class
End Namespace
