using System.Collections.Generic;
using System.Linq;
using System.Windows.Controls;

namespace DockitMigrator.View.Planner
{
    /// <summary>
    /// The SharePoint planner: the source site's inventory totals, stored on the connection page by
    /// SPInventory, shown beside the target chosen on SPConnect.
    /// </summary>
    public partial class SPPlanner : Page
    {
        private readonly FSSharePointConnection _sourceSP;
        private readonly SPConnect _targetPage;

        public SPPlanner(FSSharePointConnection sourceSP, SPConnect targetPage)
        {
            InitializeComponent();
            _sourceSP = sourceSP;
            _targetPage = targetPage;
        }

        /// <summary>Shows the source's totals, in the order SPInventory stored them, and the target.</summary>
        public void Validate()
        {
            txtSource.Text = _sourceSP.TargetUrl;
            txtTarget.Text = _targetPage.TargetUrl;
            lstPlan.ItemsSource = (_sourceSP._sourceSPCount ?? new Dictionary<string, long>()).ToList();
        }
    }
}
