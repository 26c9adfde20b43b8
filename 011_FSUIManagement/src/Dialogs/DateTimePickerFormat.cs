namespace FSUIManagement.Dialogs
{
    /// <summary>
    ///  Enumerates the format paradigms.
    /// </summary>
    public enum DateTimePickerFormat
    {
        /// <summary>
        /// The value is displayed using the long date format string, as defined by the system.
        /// </summary>
        Long,

        /// <summary>
        /// The value is displayed using the short date format string, as defined by the system.
        /// </summary>
        Short,

        /// <summary>
        /// The value is displayed using the time format string, as defined by the system.
        /// </summary>
        Time,

        /// <summary>
        /// The value is displayed in the custom format specified by the Format property.
        /// </summary>
        Custom

    }
}
