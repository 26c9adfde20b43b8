using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    public partial class Settings
    {
        /// <summary>The grid that hosts the chosen settings view, under the name the connection view model reads.</summary>
        public Grid SettingsHolderControl => detailGrid;
    }
}
