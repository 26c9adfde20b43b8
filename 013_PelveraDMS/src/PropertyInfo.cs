#region Using Directives


#endregion

namespace Pelvera.DMS
{
    /// <summary>
    /// Structure to hold the adapter property information.
    /// </summary>
    public struct PropertyInfo
    {
        public string PropertyName;

        public string PropertyValue;

        public PropertyInfo(string propertyName, string propertyValue)
        {
            this.PropertyName = propertyName;
            this.PropertyValue = propertyValue;
        }
    }
}
