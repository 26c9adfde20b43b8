namespace SPUIManagement.Properties
{
    /// <summary>Texts, log names and category file names of the wizard dialogs.</summary>
    public static class Resources
    {
        public const string Black = "Black";
        public const string Blue = "Blue";
        public const string Categories = "Categories";
        public const string Category = "Category";
        public const string Cyan = "Cyan";
        public const string DeserializeActiveGroups = "Deserialize Active Groups";
        public const string DeserializeActiveGroups1 = "Deserialize Active Groups1";
        public const string Error = "Error";
        public const string EventsCreator = "Events Creator";
        public const string Fuchsia = "Fuchsia";
        public const string Gray = "Gray";
        public const string Green = "Green";
        public const string Indexing_Title = "Indexing Title";
        public const string LoadingConstant = "Loading...";
        public const string Maroon = "Maroon";
        public const string UserMappingErrorMsg = "Please enter both the source and the target user.";
        public const string Name = "Name";
        public const string Navy = "Navy";
        public const string OK8 = "OK8";
        public const string Olive = "Olive";
        public const string Orange = "Orange";
        public const string Profile_BTN_ADD_USER = "Profile BTN ADD USER";
        public const string Profile_HC_EXCEPTION_CATEGORY = "Profile HC EXCEPTION CATEGORY";
        public const string Profile_HC_EXCEPTION_SUBCATEGORY_CLEAR_USERS = "Profile HC EXCEPTION SUBCATEGORY CLEAR USERS";
        public const string Profile_HC_EXCEPTION_SUBCATEGORY_FILL_USERS = "Profile HC EXCEPTION SUBCATEGORY FILL USERS";
        public const string Profile_HC_EXCEPTION_SUBCATEGORY_FORM_CLOSED = "Profile HC EXCEPTION SUBCATEGORY FORM CLOSED";
        public const string Profile_HC_EXCEPTION_SUBCATEGORY_FORM_LOAD = "Profile HC EXCEPTION SUBCATEGORY FORM LOAD";
        public const string Profile_HC_EXCEPTION_SUBCATEGORY_FORM_OK = "Profile HC EXCEPTION SUBCATEGORY FORM OK";
        public const string Profile_HC_EXCEPTION_SUBCATEGORY_LOAD = "Profile HC EXCEPTION SUBCATEGORY LOAD";
        public const string Profile_HC_EXCEPTION_SUBCATEGORY_PROFILE_DEL = "Profile HC EXCEPTION SUBCATEGORY PROFILE DEL";
        public const string Profile_HC_MSG_FAIL_ADD = "Profile HC MSG FAIL ADD";
        public const string Profile_HC_TITLE = "Profile HC TITLE";
        public const string Profile_HC_VAL_MSG_CONFORM_PASSWORD = "Profile HC VAL MSG CONFORM PASSWORD";
        public const string Profile_HC_VAL_MSG_PASSWORD = "Profile HC VAL MSG PASSWORD";
        public const string Profile_HC_VAL_MSG_USER_NAME = "Profile HC VAL MSG USER NAME";
        public const string Profile_LBL_PASSWORD = "Profile LBL PASSWORD";
        public const string Profile_LBL_USER_NAME = "Profile LBL USER NAME";
        public const string Profile_TT_ADD_USER = "Profile TT ADD USER";
        public const string Profiles_HC_MSG_NO_USER = "Profiles HC MSG NO USER";
        public const string Profiles_HC_MSG_USERS_ARE_REMOVED = "Profiles HC MSG USERS ARE REMOVED";
        public const string Profiles_HC_MSG_USER_EXISTS = "Profiles HC MSG USER EXISTS";
        public const string Profiles_HC_MSG_USER_IS_REMOVED = "Profiles HC MSG USER IS REMOVED";
        public const string Profiles_HC_MSG_USER_PREFIX = "Profiles HC MSG USER PREFIX";
        public const string Profiles_HC_MSG_USER_SUFFIX = "Profiles HC MSG USER SUFFIX";
        public const string Purple = "Purple";
        public const string Red = "Red";
        public const string Teal = "Teal";
        public const string TriggersCreator = "Triggers Creator";
        public const string White = "White";
        public const string Yellow = "Yellow";
        public const string color = "Color";
        public const string drawItem = "draw Item";
        public const string AlreadyExist = "The field already exists.";
        public const string FieldName = "Enter a field name.";
        public const string RadioText_Str = "Single line of text";

        /// <summary>Hidden table of the settings hub: its texts are not in the project. Each member stands
        /// for its own name only so that the hub's case labels stay distinct; no text is decoded or supplied.</summary>
        public static class classReplacement
        {
            public const string bk = nameof(bk);
            public const string bl = nameof(bl);
            public const string bm = nameof(bm);
            public const string bn = nameof(bn);
            public const string bo = nameof(bo);
            public const string bp = nameof(bp);
            public const string bq = nameof(bq);
            public const string bs = nameof(bs);
            public const string bt = nameof(bt);
            public const string bu = nameof(bu);
            public const string bv = nameof(bv);
            public const string bw = nameof(bw);
            public const string bx = nameof(bx);
            public const string by = nameof(by);
            public const string bz = nameof(bz);
            public const string ca = nameof(ca);
            public const string cb = nameof(cb);
            public const string cc = nameof(cc);
            public const string cd = nameof(cd);
            public const string ce = nameof(ce);
            public const string cf = nameof(cf);
            public const string cg = nameof(cg);
            public const string ch = nameof(ch);
            public const string ru = nameof(ru);
            public const string uf = nameof(uf);
            public const string uh = nameof(uh);
            public const string vs = nameof(vs);
            public const string vu = nameof(vu);
            public const string vx = nameof(vx);
            public const string wq = nameof(wq);
        }
    }
}
