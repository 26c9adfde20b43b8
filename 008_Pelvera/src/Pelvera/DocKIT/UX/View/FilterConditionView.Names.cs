using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    public partial class FilterConditionView
    {
        // The settings and project details screens reach the filter view's parts under these
        // names. A match-all radio stands for FilterCase.IsSatisfied true; the tab control picks
        // the file (0) or folder (1) filters.
        public Grid columnMapping => FilterConditionGrid;
        public ListBox FileFilterFolder_filterListView => FileFilterListView;
        public TabControl filterTypesCombo => FilterConditionTabControl;
        public TabControl FilerCase_cmbox => FilterConditionTabControl;
        public RadioButton SatisfyAnyoneRadio => FileAnd;
        public RadioButton SatisfyAllRadio => FileOr;
        public RadioButton SatisfyAnyoneRadioFolder => FolderAnd;
        public RadioButton SatisfyAllRadioFolder => FolderOr;
        public RadioButton FileFilter_true_rbtn => FileAnd;
        public RadioButton FileFilter_false_rbtn => FileOr;
        public RadioButton FolderFilter_true_rbtn => FolderAnd;
        public RadioButton FolderFilter_False_rbtn => FolderOr;
    }
}
