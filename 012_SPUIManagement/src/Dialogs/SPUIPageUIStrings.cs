namespace SPUIManagement.Dialogs
{
    /// <summary>Texts of the list migration option dialog.</summary>
    public static class SPUIPageUIStrings
    {
        public const string _0ApplyToallItemsbelow = "0 Apply Toall Itemsbelow";
        public const string _0ApplytoAlltheDocuments = "0 Applyto Allthe Documents";
        public const string _0ApplytoAlltheExistingDocuments = "0 Applyto Allthe Existing Documents";
        public const string _0ApplytoAlltheExistingFolders = "0 Applyto Allthe Existing Folders";
        public const string _0ApplytoAlltheItems = "0 Applyto Allthe Items";
        public const string _0CustomizeDocumentOption = "0 Customize Document Option";
        public const string _0CustomizeImportItemOption = "0 Customize Import Item Option";
        public const string _0CustomizeItemOption = "0 Customize Item Option";
        public const string _0Details = "0 Details";
        public const string _0DetailsOfExistingDocuments = "0 Details Of Existing Documents";
        public const string _0DetailsOfExistingFolders = "0 Details Of Existing Folders";
        public const string _0ExistingDocuments = "0 Existing Documents";
        public const string _0ExistingFolders = "0 Existing Folders";
        public const string _0MergeTheItemWith = "0 Merge The Item With";
        public const string _0MergetheDocumentWith = "0 Mergethe Document With";
        public const string _0MergetheItemWith = "0 Mergethe Item With";
        public const string _0Options = "0 Options";
        public const string _0ReplaceTheExisting = "0 Replace The Existing";
        public const string _0ReplacetheExistingDocument = "0 Replacethe Existing Document";
        public const string _0ReplacetheExistingItem = "0 Replacethe Existing Item";
    }
}
