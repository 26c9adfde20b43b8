using System.Windows.Controls;

namespace Pelvera.Windows.Application.Components.DatePickers
{
    /// <summary>The date picker a rule's date condition is entered with.</summary>
    public class DateTimePicker : DatePicker
    {
    }
}
