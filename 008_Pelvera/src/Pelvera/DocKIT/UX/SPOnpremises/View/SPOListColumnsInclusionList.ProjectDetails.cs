using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.SPOnpremises.View
{
    /// <summary>The names under which the project details view shows a saved list column inclusion list.</summary>
    public partial class SPOListColumnsInclusionList
    {
        public RadioButton isInclusion_rdbtn => includeListRadioButton;
        public RadioButton isExclusion_rdbtn => excludeListRadioButton;
        public ListBox lstSiteListColumnsList => InclusionListBox;

        /// <summary>This dialog shows no message; the details view only hides it.</summary>
        public TextBlock lbl_message { get; } = new TextBlock();
    }
}
