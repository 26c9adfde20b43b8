Namespace Pelvera.DocKIT.Utilities.Dialogs

''' <summary>
''' LeaveAsIs is first and so equals 0, which means an unset value copies nothing.
''' </summary>
Public Enum SettingsCopierConfirmationType

    ''' <summary>
    '''  No Copy Settings is performed.
    ''' </summary>
    LeaveAsIs
    ''' <summary>
    '''  Copy Settings only.
    ''' </summary>
    CopySettings
    ''' <summary>
    '''  Move Settings.
    ''' </summary>
    MoveSettings
End Enum

End Namespace
