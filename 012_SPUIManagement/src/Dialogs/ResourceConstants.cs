namespace SPUIManagement.Dialogs
{
    /// <summary>Texts, log names and query element names of the site condition dialog.</summary>
    public static class ResourceConstants
    {
        public const string AddListViewFilterDialog = "Add List View Filter Dialog";
        public const string AddListViewFilterDialogConstants = "Add List View Filter Dialog Constants";
        public const string CloseComma = ")";
        public const string CreateCamlFilter = "Create Caml Filter";
        public const string EnterVefificationValueMessage = "Enter Vefification Value Message";
        public const string EqConst = "Eq";
        public const string Equals = "Equals";
        public const string IsNull = "Is Null";
        public const string LoadString = "Load String";
        public const string MetadataRules = "Metadata Rules";
        public const string MsgBoxTitle = "Msg Box Title";
        public const string NotEqual = "Not Equal";
        public const string OpenComma = "(";
        public const string OpenParentheses = "(";
        public const string Owner = "Owner";
        public const string ParentWebUrl = "Parent Web Url";
        public const string Permissons = "Permissons";
        public const string QueryConst = "Query";
        public const string SelectOperatorMessage = "Select Operator Message";
        public const string Site_Template = "Site Template";
        public const string Site_Title = "Site Title";
        public const string Site_URL = "Site URL";
        public const string Site_condition_description = "Site condition description";
        public const string WhereConst = "Where";
        public const string desc = "desc";
        public const string indentCaml = "indent Caml";
        public const string metadataConditionDialog = "metadata Condition Dialog";
    }
}
