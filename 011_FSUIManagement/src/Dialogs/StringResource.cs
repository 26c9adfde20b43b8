namespace FSUIManagement.Dialogs
{
    /// <summary>Texts, log names and category file element names of the category dialogs.</summary>
    public static class StringResource
    {
        public const string Action = "Category ";
        public const string AlreadyExists = "Already Exists";
        public const string Black = "Black";
        public const string Blue = "Blue";
        public const string Categories = "Categories";
        public const string Category = "Category";
        public const string Color = "Color";
        public const string Cyan = "Cyan";
        public const string DeserializeActiveGroups = "Deserialize Active Groups";
        public const string DeserializeActiveGroups1 = "Deserialize Active Groups1";
        public const string DeserializeCategory1 = "Deserialize Category1";
        public const string EnterValidName = "Enter Valid Name";
        public const string Fuchsia = "Fuchsia";
        public const string Gray = "Gray";
        public const string Green = "Green";
        public const string HashTag = "#";
        public const string IsCreated = " is created.";
        public const string Maroon = "Maroon";
        public const string Message = "Message";
        public const string MoreColors = "More Colors...";
        public const string Name = "Name";
        public const string Navy = "Navy";
        public const string Olive = "Olive";
        public const string Orange = "Orange";
        public const string Purple = "Purple";
        public const string Red = "Red";
        public const string SerializeCategory = "Serialize Category";
        public const string SerializeCategory1 = "Serialize Category1";
        public const string Teal = "Teal";
        public const string Usps_Load = "Usps Load";
        public const string Usps_Load1 = "Usps Load1";
        public const string Usps_Load2 = "Usps Load2";
        public const string White = "White";
        public const string X6 = "X6";
        public const string Yellow = "Yellow";
        public const string cbColors_DrawItem = "cb Colors Draw Item";
    }
}
