using FSUIManagement.Dialogs;
namespace SPUIManagement.Dialogs
{
    ///**************************************************************************************************
    /// ClassName: FieldInfo
    /// Description:Stores the properties used in the rules.
    ///***************************************************************************************************

    public class FieldInfo
    {
        public string FieldName;
        public string FieldCategory;
        public string FieldInternalName;
        public string FieldType;
        public FieldComeFrom FieldFrom;

        /// <summary>
        /// Initializes a new Instance of the FieldInfo class
        /// </summary>
        /// <param name="fieldName">
        /// Contains the Field Name.
        /// </param>
        /// <param name="fieldCategory">
        /// Contains the Field Category.
        /// </param>
        public FieldInfo(string fieldName, string fieldCategory, string internalName, string fieldType, FieldComeFrom fieldFrom)
        {
            FieldName = fieldName;
            FieldCategory = fieldCategory;
            FieldInternalName = internalName;
            FieldType = fieldType;
            FieldFrom = fieldFrom;
        }

        /// <summary>
        /// This is what the combo box shows, for example "Created[ System Field ]".
        /// </summary>
        public override string ToString()
        {
            return FieldName + "[ " + FieldCategory + " ]";
        }
        /// <summary>
        /// Same format as ToString but with the internal name, for example "Author[ System Field
        /// ]".
        /// </summary>
        public string InternalName()
        {

            return FieldInternalName + "[ " + FieldCategory + " ]";
        }
    }
}
