namespace FSUIManagement.Dialogs
{
    /// <summary>Messages of the category list when a category is added.</summary>
    public static class Resource1
    {
        public const string PleaseFillTheName = "Please fill in the name.";
        public const string uer = "Category ";
        public const string AlreadyExist = " already exists.";
        public const string HasBeenAdded = " has been added.";
    }
}
