' Enumerates three choices for a settings-copier confirmation: leave unchanged, copy or move.
Namespace Dialogs
   Public Enum SettingsCopierConfirmationType
      LeaveAsIs
      CopySettings
      MoveSettings
   End Enum
End Namespace
