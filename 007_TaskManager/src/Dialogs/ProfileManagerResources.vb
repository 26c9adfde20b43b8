' Texts of the profile manager: the names of its steps, its status lines and its messages.
Friend NotInheritable Class Details
    Friend Const Load As String = "Load"
    Friend Const Remove As String = "Remove"
    Friend Const Show As String = "Show"
    Friend Const Close As String = "Close"
    Friend Const ClearList As String = "ClearList"
    Friend Const LoadProfiles As String = "LoadProfiles"
    Friend Const RemoveProfile As String = "RemoveProfile"
    Friend Const RemoveProfiles As String = "RemoveProfiles"
    Friend Const GeneralStatus As String = "Loading profiles..."
    Friend Const DeleteStatus As String = "Removing profiles..."
End Class

Friend NotInheritable Class Info
    Friend Const ErrorInfo As String = "Error"
    Friend Const InfoCaption As String = "Profile Manager"
    Friend Const KeySettingsCaption As String = "Profile Manager"
End Class

Friend NotInheritable Class ResourceMessages
    Friend Const RemoveProfileConfirmation As String = "Remove the selected profiles?"
    Friend Const RemoveProfileEmpty As String = "Select the profiles to remove."
End Class

' The window-update lock of the grid helpers.
Friend Module UIManagement
    Friend Function LockWindowUpdate(ByVal hWndLock As IntPtr) As Boolean
        Return Pelvera.DMS.GridView.LockWindowUpdate(hWndLock)
    End Function
End Module
