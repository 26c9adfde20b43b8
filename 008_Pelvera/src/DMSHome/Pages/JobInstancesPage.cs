/*
 * Shows a list of job instances in a grouped list view and forwards the user's row commands to an
 * IActions object. The two-argument constructor stores the action and the list. On Loaded, the
 * page applies the view, item style and group style from its own resources, widens the middle
 * columns to fill the list, and groups the list's default collection view by start time. Row
 * handlers climb from the clicked element to its ListViewItem and pass that row's
 * JobInstanceListItem to RemoveInstance, Retry or ShowActivity; the last two also receive the
 * whole list. The group header button expands or collapses every group and records the new state
 * in its Tag.
 */
namespace DMSHome.Pages
{
    #region Using Directives

    using System;
    using System.Collections.Generic;
    using System.Security;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Controls.Primitives;
    using System.Windows.Data;
    using System.Windows.Documents;
    using System.Windows.Forms.Integration;
    using System.Windows.Input;
    using System.Windows.Media;
    using System.Windows.Media.Animation;
    using Microsoft.Win32;
    using System.Diagnostics;
    using DockitMigrator;
    using DMSHome;
    using Pelvera.DMS;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.Windows.Application.UI;
    using GridView = System.Windows.Controls.GridView;
    #endregion


    /// <summary>
    /// Interaction logic for JobInstancesPage.xaml
    /// </summary>
    public partial class JobInstancesPage : Page
    {
        /// <summary>
        /// Receives every row command. Only the two-argument constructor sets it, so it stays null
        /// when the page is built with the parameterless constructor.
        /// </summary>
        IActions _action;
        /// <summary>
        /// Serves as the list view's ItemsSource and is also handed to Retry and ShowActivity. The
        /// page keeps the caller's list reference rather than a copy of it.
        /// </summary>
        List<JobInstanceListItem> _jobInstances;

        /// <summary>
        /// Builds the controls only; both fields stay null.
        /// </summary>
        public JobInstancesPage()
        {
            InitializeComponent();
        }

        public JobInstancesPage(IActions action, List<JobInstanceListItem> jobInstances)
        {
            InitializeComponent();

            _action = action;
            _jobInstances = jobInstances;
        }


        private void jobinstancespage_loaded(object sender, RoutedEventArgs e)
        {
            try
            {

                // The as casts give null when a resource holds a value of another type.
                listview1.View = this.Resources[AppStrings.JobInstancesViewKey] as ViewBase;
                listview1.ItemContainerStyle = this.Resources[AppStrings.JobInstanceItemStyleKey] as Style;
                listview1.ItemsSource = _jobInstances;
                // The group style is cleared before it is added, so only one group style remains
                // if Loaded fires again when the page re-enters the visual tree.
                listview1.GroupStyle.Clear();
                listview1.GroupStyle.Add(this.Resources[AppStrings.JobInstanceGroupStyleKey] as GroupStyle);




                ////widthchanging at initial load listview
                double ListWidth = listview1.ActualWidth;

                // ActualWidth is 0 before layout has happened, and a list of 675 or narrower leaves
                // no width to share; the resize is skipped then, so the columns keep their template widths.
                if (ListWidth > 675)
                {
                    for (int Counter1 = 0; Counter1 < (listview1.View as GridView).Columns.Count; Counter1++)
                    {
                        // Only columns from index 5 up to the one before the last are resized; the
                        // first five and the last one keep fixed widths. The leftover width, minus
                        // 675, is split five ways: an 1175 wide list gives (1175 - 675) / 5 = 100
                        // for each.
                        if (Counter1 > 4 && Counter1 != (listview1.View as GridView).Columns.Count - 1)
                        {
                            (listview1.View as GridView).Columns[Counter1].Width = (ListWidth - 675) / 5;
                        }
                    }
                }

                // For a List, the default view is shared by every binding to that same list, so
                // the grouping set here applies wherever the list is bound.
                CollectionView view =
        (CollectionView)CollectionViewSource.GetDefaultView(listview1.ItemsSource);


                view.GroupDescriptions.Clear();
                // Items whose StartTime converts to the same value through
                // RelativeDateValueConverter share one group, so one group can hold several
                // distinct times.
                view.GroupDescriptions.Add(new PropertyGroupDescription("StartTime",  new RelativeDateValueConverter() ));
                // With no sort descriptions, items keep the list's own order inside their groups.
                view.SortDescriptions.Clear();
            }
            catch (Exception ex)
            {
                // Any failure in the setup above is only logged with its message. The page stays
                // shown with whatever steps had completed before the exception.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppStrings.JobInstancesLogSource,
                AppStrings.JobInstancesLogMethod, ex.Message);
            }
        }


        private void JsonPanel_MouseRightButtonUp(object sender, MouseButtonEventArgs e)
        {

        }

        private void golink_SizeChanged(object sender, SizeChangedEventArgs e)
        {

        }

        private void TaskListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {

        }




        private void CurrentItemScrollViewer_PreviewMouseWheel(object sender, MouseWheelEventArgs e)
        {

        }
   








        /// <summary>
        /// e.OriginalSource is the element clicked inside the row template; walking up to its
        /// ListViewItem yields the row whose Content is the data item. Unlike Retry, this handler
        /// has no catch, so exceptions from the lookup or from RemoveInstance propagate.
        /// </summary>
        private void DeleteInstance(object sender, MouseButtonEventArgs e)
        {

          

            ////removing selected job instances
            ListViewItem item =
                VisualTree.GetParent(e.OriginalSource, typeof(ListViewItem)) as ListViewItem;

          
            JobInstanceListItem jobInstance = item.Content as JobInstanceListItem;
            // Removal is left to the action; the page neither edits _jobInstances nor refreshes
            // the view itself.
            _action.RemoveInstance(jobInstance);
            
        
      

        }

        private void myProperty_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {

        }

        private void Retry_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {

            // Failures in finding the row or in Retry are shown to the user in a message box
            // titled Retry instead of being logged.
            try
            {

                ListViewItem item =
                VisualTree.GetParent(e.OriginalSource, typeof(ListViewItem)) as ListViewItem;
                JobInstanceListItem jobInstance = item.Content as JobInstanceListItem;
                _action.Retry(jobInstance, _jobInstances,null);
       
            }
            catch (Exception ex)
            {
                MessageBox.Show("Unable to retry the operation.\n" + ex.Message,"Retry", MessageBoxButton.OK, MessageBoxImage.Error);
            }

        
        }


   

        /// <summary>
        /// Uses sender itself as the ListViewItem, so this handler must be attached to the item
        /// container; ShowActivity_Click below reaches the row from OriginalSource instead.
        /// </summary>
        private void showactivity_Click(object sender, RoutedEventArgs e)
        {
            //Show Activity.
            JobInstanceListItem jobInstance = (sender as ListViewItem).Content as JobInstanceListItem;
               _action.ShowActivity(jobInstance, _jobInstances); 
      
     
        }

        private void MouseEnter_CloseExpanderList(object sender, MouseEventArgs e)
        {

            // This handler and the next one change only the page cursor, hand on enter and arrow
            // on leave; no expander is touched.
            this.Cursor = System.Windows.Input.Cursors.Hand;
        }


        private void MouseLeave_OpenExpanderList(object sender, MouseEventArgs e)
        {

            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }

        private void Minimenu_Click(object sender, RoutedEventArgs e)
        {

        }

        private void comboBox1_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {

        }
        /// <summary>
        /// Handles the Click event of the btn_GroupHeaderDisplayStyle control.
        /// Expands/Collpses the group content based eon the click.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="RoutedEventArgs"/> instance containing the event data.</param>
        private void btn_GroupHeaderDisplayStyle_Click(object sender, RoutedEventArgs e)
        {
            // The Tag carries the toggle state: CollapseAllTag means this click collapses the
            // groups, and any other value means it expands them.
            Button btn = sender as Button;
            if (btn.Tag.ToString() == AppStrings.CollapseAllTag)
            {
                // Takes the first StackPanel found under the list view as the panel of groups and
                // treats each child as a GroupItem whose first Expander is toggled. This depends
                // on the group style template.
                foreach (UIElement group in (VisualTree.GetDescendantByType(listview1, typeof(StackPanel)) as StackPanel).Children)
                {
                    Expander expander = VisualTree.GetDescendantByType(group as GroupItem, typeof(Expander)) as Expander;
                    expander.IsExpanded = false;
                }
                ((((btn.Content) as StackPanel).Children[0]) as Image).Source = this.Resources[AppStrings.ExpandAllImageKey] as DrawingImage;
                btn.Tag = AppStrings.ExpandAllTag;
            }
            else
            {
                // Reached for any Tag other than CollapseAllTag; it sets the collapse image and
                // tag back, completing the two-state cycle.
                foreach (UIElement group in (VisualTree.GetDescendantByType(listview1, typeof(StackPanel)) as StackPanel).Children)
                {
                    Expander expander = VisualTree.GetDescendantByType(group as GroupItem, typeof(Expander)) as Expander;
                    expander.IsExpanded = true;
                }
                ((((btn.Content) as StackPanel).Children[0]) as Image).Source = this.Resources[AppStrings.CollapseAllImageKey] as DrawingImage;
                btn.Tag = AppStrings.CollapseAllTag;
            }
        }

        private void IHaveIssues_Expanded(object sender, RoutedEventArgs e)
        {

        }

        private void ShowActivity_Click(object sender, RoutedEventArgs e)
        {
            ListViewItem item =
              VisualTree.GetParent(e.OriginalSource, typeof(ListViewItem)) as ListViewItem;


            JobInstanceListItem jobInstance = item.Content as JobInstanceListItem;
            // Same call as showactivity_Click, but the row is found from the clicked element. The
            // whole list goes along with the chosen item.
            _action.ShowActivity(jobInstance, _jobInstances);


        }
    }
}
