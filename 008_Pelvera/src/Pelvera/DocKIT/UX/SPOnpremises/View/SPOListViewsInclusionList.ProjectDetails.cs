using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.SPOnpremises.View
{
    /// <summary>The names under which the project details view shows a saved list view inclusion list.</summary>
    public partial class SPOListViewsInclusionList
    {
        public RadioButton isInclusion_rdbtn => includeListRadioButton;
        public RadioButton isExclusion_rdbtn => excludeListRadioButton;
        public ListBox lstSiteListViewsList => InclusionListBox;

        /// <summary>This dialog shows no message; the details view only hides it.</summary>
        public TextBlock lbl_message { get; } = new TextBlock();
    }
}
