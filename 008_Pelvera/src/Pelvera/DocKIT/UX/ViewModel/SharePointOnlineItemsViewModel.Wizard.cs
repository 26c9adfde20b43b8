using System.Windows;
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SharePointOnlineItemsViewModel
    {
        /// <summary>A wizard page's message, shown as the page's validation message; the number names the page's check.</summary>
        public static void DisplayValidationErrorMsg(string errorMsg, int check)
        {
            DisplayValidationErrorMsg(errorMsg);
        }

        /// <summary>A wizard page's own error line, shown in place.</summary>
        public static void DisplayValidationErrorMsg(TextBlock errorText, int check)
        {
            errorText.Visibility = Visibility.Visible;
        }
    }
}
