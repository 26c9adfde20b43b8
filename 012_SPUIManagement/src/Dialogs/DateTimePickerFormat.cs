/*
 * Lists the display formats a date-time picker can use.
 */
namespace SPUIManagement.Dialogs
{
    public enum DateTimePickerFormat
    {
        Long,
        Short,
        Time,
        Custom
    }
}
