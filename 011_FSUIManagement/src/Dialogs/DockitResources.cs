namespace Pelvera.Dockit
{
    /// <summary>Texts and log names of the category and profile dialogs.</summary>
    public static class DockitResources
    {
        public const string Black = "Black";
        public const string Blue = "Blue";
        public const string CatSelectionChangeErrLog = "Cat Selection Change Err Log";
        public const string CategoryNameEmptyMsg = "Category Name Empty Msg";
        public const string CommonLogCategoryName = "Common Log Category Name";
        public const string ConfirmPwdMsg = "Confirm Pwd Msg";
        public const string Cyan = "Cyan";
        public const string DepartmentDocuments = "Department Documents";
        public const string DuplicateCategoryMsg1 = "Duplicate Category Msg1";
        public const string DuplicateCategoryMsg2 = "Duplicate Category Msg2";
        public const string EditProfileMsg = "Edit Profile Msg";
        public const string EditProfileMsg1 = "Edit Profile Msg1";
        public const string EditProfileMsg2 = "Edit Profile Msg2";
        public const string ErrorMsgBoxCaption = "Error Msg Box Caption";
        public const string Fuchsia = "Fuchsia";
        public const string Gray = "Gray";
        public const string Green = "Green";
        public const string LoadProfileManager = "Load Profile Manager";
        public const string Maroon = "Maroon";
        public const string Navy = "Navy";
        public const string NewCatDlgErrLog = "New Cat Dlg Err Log";
        public const string Olive = "Olive";
        public const string Orange = "Orange";
        public const string PasswordEmptyMsg = "Password Empty Msg";
        public const string ProClearlistErrLog = "Pro Clearlist Err Log";
        public const string ProClosedErrLog = "Pro Closed Err Log";
        public const string ProDlgAddErrLog = "Pro Dlg Add Err Log";
        public const string ProInvalidateErrLog = "Pro Invalidate Err Log";
        public const string ProLoadErrLog = "Pro Load Err Log";
        public const string ProRemoveErrLog = "Pro Remove Err Log";
        public const string ProShownErrLog = "Pro Shown Err Log";
        public const string ProfileUserNameLog1 = "Profile User Name Log1";
        public const string ProfileUserNameLog2 = "Profile User Name Log2";
        public const string Purple = "Purple";
        public const string Red = "Red";
        public const string ReservedCategory = "Reserved Category";
        public const string SaveTips = "Save Tips";
        public const string SelectUsers = "Select Users";
        public const string SelectedUser = "Selected User";
        public const string SelectedUsersMsg = "Selected Users Msg";
        public const string Teal = "Teal";
        public const string Trash = "Trash";
        public const string UsernameEmptyMsg = "Username Empty Msg";
        public const string White = "White";
        public const string Yellow = "Yellow";
    }
}
