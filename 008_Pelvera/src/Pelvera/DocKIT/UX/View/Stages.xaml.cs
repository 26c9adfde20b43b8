/*
 * Code-behind that sizes the stage strip. It splits the main grid's current width evenly among the
 * stages and hands that width to the StagingViewModel in the DataContext. Both load overloads
 * store the settings and, only when that view model is present, compute the width before binding
 * stages. Each grid resize recomputes the width from the view model's stage count and pushes it
 * back through ChangeSize.
 */
namespace Pelvera.DocKIT.UX.View
{
    using System;
    using System.Collections.Generic;
    using System.Windows;
    using Pelvera.DocKIT.Core.Settings;

    /// <summary>
    /// Interaction logic for Stages.xaml
    /// </summary>
    public partial class Stages
    {
        /// <summary>
        /// Read by the parameterless StageSize to pick a divisor of 4 for list-permission jobs
        /// instead of 5.
        /// </summary>
        public ProjectSettings _settins;
        /// <summary>
        /// Keeps its last value when the grid has no width yet, and starts at 0.
        /// </summary>
        private double _stagewidth;

        public Stages()
        {
            this.InitializeComponent();
        }
       
        private void StageMainGrid_SizeChanged(object sender, System.Windows.SizeChangedEventArgs e)
        {
            ChangeSize();
        }

        /// <summary>
        /// Update the stage view size.
        /// </summary>
        private void StageSize()
        {
            try
            {
                if (StageMainGrid == null)
                {
                    return;
                }

                double totalWidth = StageMainGrid.ActualWidth;
                if (totalWidth > 0)
                {
                    // For example, a grid 1000 wide gives 200 per stage, or 250 for a
                    // list-permission job.
                    _stagewidth = totalWidth / 5;
                   

                    if ((_settins != null) && (_settins.MigrationJobType == JobType.ListPermission))
                    {
                        _stagewidth = totalWidth / 4;
                    }
                }
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Updates the stage width according to number of stages
        /// </summary>
        private void StageSize(int noofStages)
        {
            try
            {
                if (StageMainGrid == null)
                {
                    return;
                }

                double totalWidth = StageMainGrid.ActualWidth;
                if (totalWidth > 0)
                {
                    // One unit is subtracted from each stage, so 1000 across 4 stages gives 249. A
                    // count of 0 yields positive infinity rather than an exception, because the
                    // division is done in double.
                    _stagewidth = (totalWidth / noofStages) - 1;
                  
                }
            }
            catch (System.Exception)
            {
            }
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
        }

        public void load(ProjectSettings settings)
        {
            _settins = settings;
            StagingViewModel vm = this.DataContext as StagingViewModel;
            if (vm != null)
            {
                StageSize();
                vm.BindStages(_stagewidth, settings);
            }
        }

        public void load(ProjectSettings settings, List<string> stages)
        {
            _settins = settings;
            StagingViewModel vm = this.DataContext as StagingViewModel;
            if (vm != null)
            {
                // A null stages list throws here, and nothing in this method catches it.
                StageSize(stages.Count);
                vm.BindStages(_stagewidth, settings, stages);
            }
        }

        public void ChangeSize()
        {
            StagingViewModel vm = this.DataContext as StagingViewModel;
            if (vm != null)
            {
                StageSize(vm.Stages.Count);
                vm.ChangeSize(_stagewidth);
            }
        }
    }
}
