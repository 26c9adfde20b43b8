using Pelvera.DocKIT.UX.ViewModel;
using System.Collections.Generic;
using System.Windows;
using System.Runtime.CompilerServices;
using System.Web;
using Pelvera.DocKIT.Core.Logging;
using System.IO;
using System.Drawing.Drawing2D;
using System.Windows.Controls;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.View
{
    #region NavigationStack

    /// <summary>
    /// Maintains navigation history for FileShare breadcrumb navigation.
    /// Stores a stack of navigation paths used by the NavigationBack and
    /// NavigationForward functionalities to navigate between FileShare folders.
    /// </summary>
    public class NavigationStack  : ViewModelBase
    {
        /// <summary>
        /// Gets or sets the current navigation position index in the history stack.
        /// </summary>
        public int NavigationIndex
        {
            get
            {
                return _navigationIndex;
            }
            set
            {
                _navigationIndex = value;
                this.OnPropertyChanged("NavigationIndex");
            }
        }
        /// <summary>
        /// Defaults to 0 and is set only by callers; nothing here keeps it within the bounds of
        /// NavigationStackItems.
        /// </summary>
        private int _navigationIndex;

        /// <summary>
        /// Gets or sets the navigation history stack containing breadcrumb tree paths.
        /// Each entry represents a complete breadcrumb path at a specific point in navigation history.
        /// </summary>
        public List<List<BreadCrumbTreeItemDataModel>> NavigationStackItems
        {
            get
            {
                return _navigationItems;
            }
            set
            {
                _navigationItems = value;
                this.OnPropertyChanged("NavigationStackItems");
            }
        }
        /// <summary>
        /// Created empty, so a new stack can be read or appended to without a null check; each
        /// inner list is one full breadcrumb path.
        /// </summary>
        private List<List<BreadCrumbTreeItemDataModel>> _navigationItems = new List<List<BreadCrumbTreeItemDataModel>>();
    }

    #endregion
}
