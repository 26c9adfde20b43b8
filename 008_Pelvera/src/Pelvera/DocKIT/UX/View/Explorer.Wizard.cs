using System.Windows;
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// The explorer's panels under the names the file-share wizard's items page reads them by.
    /// </summary>
    public partial class Explorer
    {
        private Panel _targetSide;

        /// <summary>The source panel, where the wizard puts its file share explorer.</summary>
        public Grid GridSource => SourceList;

        /// <summary>
        /// The whole target side (connection panel, user panel and target list); the wizard clears
        /// it and puts the connection panel or its own SharePoint explorer in it, so it is kept
        /// from the first read on.
        /// </summary>
        public Panel GridSP => _targetSide ?? (_targetSide = (Panel)TargetList.Parent);

        /// <summary>The target's connection panel, shown while no target site is connected.</summary>
        public StackPanel GridConnectionPanel => TargetPanel;
        public StackPanel GridSPOConnectionPanel => TargetPanel;

        /// <summary>The target side's other panel, which the wizard hides.</summary>
        public StackPanel AzureView => SelectUserPanel;

        /// <summary>Brings the migrate tab, where the items are chosen, to the front.</summary>
        public void SetTabIndex()
        {
            ExplorerTabs.SelectedItem = MigrateTabHome;
        }
    }
}
