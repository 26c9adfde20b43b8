/*
 * Keeps the ordered list of wizard stages that a stage bar binds to, and reacts when a stage is
 * clicked. BindStages fills the list, either with a fixed sequence or with names the caller
 * supplies. ChangeStage and ChangeSize then walk that same list in order to update flags, widths
 * and margins, so they have an effect only after the list has been bound. SelectStageCommand turns
 * a clicked stage into a task string for the main page's view model, or sends the main page
 * straight to its final stage. StagingModel is the per-stage item, and each of its setters raises
 * a change notification so the view refreshes.
 */
namespace Pelvera.DocKIT.UX.View
{
    using Pelvera.DocKIT.Core.Logging;
    using Pelvera.DocKIT.Core.Settings;
    using Pelvera.DocKIT.UX.ViewModel;
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Windows;
    using System.Windows.Input;
using SPUIManagement.Wizards.Views;

    /// <summary>
    /// Change notification comes from the wizard ViewModelBase, which StagingModel below also uses.
    /// </summary>
    public class StagingViewModel : SPUIManagement.Wizards.Views.ViewModelBase
    {
        /// <summary>
        /// Backing list for Stages. BindStages clears and refills this same instance, so the view
        /// sees items being added rather than a replaced collection.
        /// </summary>
        private ObservableCollection<StagingModel> _stages;
        /// <summary>
        /// Cached command. It is created on the first read of SelectStageCommand and reused
        /// afterwards.
        /// </summary>
        private RelayCommand _stageCommand;

        /// <summary>
        /// Default constructor
        /// </summary>
        public StagingViewModel()
        {
            // The list is created up front so the first BindStages call can clear and fill it
            // without a null check.
            this._stages = new ObservableCollection<StagingModel>();
        }

        /// <summary>
        /// Gets/Sets of Staging collection
        /// </summary>
        public ObservableCollection<StagingModel> Stages
        {
            get
            {
                return this._stages;
            }

            set
            {
                this._stages = value;
                // This notification fires only when the whole collection is swapped; adds and
                // removes are reported by the collection itself.
                OnPropertyChanged("Stages");
            }
        }

        /// <summary>
        /// For stage wise maximize size
        /// </summary>
        /// <param name="width"> column width</param>
        /// <param name="settings">Project settings</param>
        public void BindStages(double width, ProjectSettings settings)
        {
            try
            {
                // Clearing first lets this method run again without duplicating stages.
                this.Stages.Clear();
                // The width is formatted with the current culture, so a fractional width such as
                // 120.5 can come out as "120,5" in some locales.
                string colWidth = width.ToString();
                StagingModel stageModel = new StagingModel();
                // Only the first stage gets RowIndex 0. The others keep the model's default of 1,
                // and ChangeSize relies on this to give the first stage its own width and margin.
                stageModel.RowIndex = 0;
                stageModel.StagingName = StageInformation.ProjectConfigurationTitle;
                stageModel.IsActive = true;
                stageModel.IsCurrentStage = true;
                // The first stage starts at a fixed "280" whatever width is passed; ChangeSize
                // later sets it to "350".
                stageModel.ItemWidth = "280";
                this.Stages.Add(stageModel);

                stageModel = new StagingModel();
                stageModel.StagingName = StageInformation.PreparationTitle;
                stageModel.ItemWidth = colWidth;
                this.Stages.Add(stageModel);

                StagingModel analysisStageModel = new StagingModel();
                analysisStageModel.StagingName = StageInformation.ExecutionTitle;
                analysisStageModel.ItemWidth = colWidth;
                this.Stages.Add(analysisStageModel);

                // The scheduler stage is added only for timer jobs. The list therefore has five
                // stages for a timer job and four otherwise, including when settings is null.
                if (settings != null)
                {
                    if (settings.MigrationJobType == JobType.Timer)
                    {
                        StagingModel schedulerStagingModel = new StagingModel();
                        schedulerStagingModel.StagingName = StageInformation.SchedulerLabel;
                        schedulerStagingModel.ItemWidth = colWidth;
                        this.Stages.Add(schedulerStagingModel);
                    }
                }

                // The final stage is added last in every case, after the optional scheduler stage.
                StagingModel triggerStagingModel = new StagingModel();
                triggerStagingModel.StagingName = StageInformation.FinalStageLabel;
                triggerStagingModel.ItemWidth = colWidth;
                this.Stages.Add(triggerStagingModel);
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// For stage wise maximize size
        /// </summary>
        /// <param name="width"> column width</param>
        /// <param name="settings">Project settings</param>
        public void BindStages(double width, ProjectSettings settings, List<string> stages)
        {
            // Builds the list from the caller's names, in the given order. A null list throws
            // inside the loop and is logged, while an empty list leaves Stages empty.
            try
            {
                this.Stages.Clear();
                string colWidth = width.ToString();
                foreach (string stageName in stages)
                {
                    StagingModel stageModel = new StagingModel();
                    // The project configuration title is matched here without regard to case. Any
                    // such entry becomes an active, current first stage with width "350", and
                    // every other name gets the column width. If the title appears twice, both
                    // entries are marked this way.
                    if (string.Equals(stageName, StageInformation.ProjectConfigurationTitle, StringComparison.InvariantCultureIgnoreCase))
                    {
                        stageModel.RowIndex = 0;
                        stageModel.StagingName = stageName;
                        stageModel.IsActive = true;
                        stageModel.IsCurrentStage = true;
                        stageModel.ItemWidth = "350";
                    }
                    else
                    {
                        stageModel.StagingName = stageName;
                        stageModel.ItemWidth = colWidth;
                    }

                    this.Stages.Add(stageModel);
                }
            }
            catch (Exception ex)
            {
                // A new Guid is used for each logged failure.
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), StageInformation.StagingViewModel, "BindStages(double width, ProjectSettings settings, List<string> stages)", ex.Message);
            }
        }

        /// <summary>
        /// Command bound to stage clicks. Its parameter is expected to be the clicked StagingModel,
        /// and anything else is ignored.
        /// </summary>
        public ICommand SelectStageCommand
        {
            get
            {
                if (this._stageCommand == null)
                {
                    this._stageCommand = new RelayCommand(o =>
                    {
                        try
                        {
                            StagingModel item = o as StagingModel;
                            if (item != null)
                            {
                                // Finds the MainPage shown in the main window's frame. If the
                                // frame holds a different page, mainPage is null, and any
                                // exception raised while resolving it is caught and logged below.
                                MainPage mainPage = ((Application.Current.MainWindow as DockitMigrator.MainWindow).mainFrame.Content as MainPage);
                                string taskToSet = string.Empty;
                                // Each stage name is trimmed and then compared exactly and
                                // case-sensitively, and the first match wins. A name that matches
                                // none of these leaves taskToSet empty, and that empty string is
                                // still passed on to the view model.
                                if (string.Equals(item.StagingName.Trim(), StageInformation.ProjectConfigurationTitle))
                                {
                                    taskToSet = StageInformation.ProjectConfigurationTask;
                                }
                                else if (string.Equals(item.StagingName.Trim(), StageInformation.PreparationTitle))
                                {
                                    taskToSet = StageInformation.PreparationTask;
                                }
                                else if (string.Equals(item.StagingName.Trim(), StageInformation.ExecutionTitle))
                                {
                                    taskToSet = StageInformation.ExecutionTask;
                                }
                                else if (string.Equals(item.StagingName.Trim(), StageInformation.SchedulerLabel))
                                {
                                    taskToSet = StageInformation.SchedulerTask;
                                }
                                else if (string.Equals(item.StagingName.Trim(), StageInformation.ListMetaDataLabel))
                                {
                                    taskToSet = StageInformation.ListMetaDataTask;
                                }
                                else if (string.Equals(item.StagingName.Trim(), StageInformation.TriggerLabel))
                                {
                                    taskToSet = StageInformation.TriggerLabel;
                                }
                                else if (string.Equals(item.StagingName.Trim(), StageInformation.FinalStageLabel))
                                {
                                    // The final stage skips the view model: the page moves itself,
                                    // and the method returns before the task dispatch below.
                                    taskToSet = string.Empty;
                                    mainPage.MoveToFinalStage();
                                    return;
                                }

                                // When the page or its view model is missing, the dispatch is
                                // skipped instead of throwing.
                                if (mainPage != null && mainPage._mainViewModel != null)
                                {
                                    mainPage._mainViewModel.ProjectConfigurationCommand.Execute(taskToSet);
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), StageInformation.StagingViewModel, "SelectStageCommand.SetInstanceValueCommand", ex.Message);
                        }
                    });
                }

                return this._stageCommand;
            }
        }

        /// <summary>
        /// ChangeStage
        /// </summary>
        /// <param name="item">Current stage</param>
        public void ChangeStage(StagingModel item)
        {
            // Walks the stages in order. Every stage up to and including the one whose trimmed
            // name equals item's is marked active, and only that one is current. Every stage after
            // it is made inactive and not current. For example, with stages A, B, C, D and item C,
            // stages A to C become active, C is current and D is deactivated. If no name matches,
            // all stages end up active and none is current. A null item throws and is caught here.
            try
            {
                bool current = false;
                foreach (StagingModel staging in this.Stages)
                {
                    if (!current)
                    {
                        staging.IsActive = true;
                        if (string.Equals(item.StagingName.Trim(), staging.StagingName.Trim()))
                        {
                            // Once the match is found, this flag sends every later stage to the
                            // else branch.
                            current = true;
                            staging.IsCurrentStage = true;
                        }
                        else
                        {
                            staging.IsCurrentStage = false;
                        }
                    }
                    else
                    {
                        staging.IsActive = false;
                        staging.IsCurrentStage = false;
                    }
                }
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Change item width
        /// </summary>
        /// <param name="width">passing width</param>
        public void ChangeSize(double width)
        {
            // Resets widths and content margins for every stage. The stage with RowIndex 0 always
            // gets width "350" and a zero left margin. The others take the passed width, with a
            // negative left margin chosen by stage name.
            try
            {
                foreach (StagingModel staging in this.Stages)
                {
                    if (staging.RowIndex == 0)
                    {
                        staging.ItemWidth = "350";
                        staging.ContentMargin = "0,5,0,0";
                    }
                    else
                    {
                        if (width > 250)
                        {
                            // width is reassigned here, so when it starts above 250 another 50 is
                            // added for each later stage. Starting at 300, the next stages get
                            // 350, 400, 450 and so on. At 250 or below, every stage gets the same
                            // width.
                            width = width + 50;
                        }

                        staging.ItemWidth = width.ToString();
                        // The Preparation check stands apart from the else-if chain below, so a
                        // name that also matched a check in that chain would end up with that
                        // chain's margin.
                        if (string.Equals(staging.StagingName, StageInformation.PreparationTitle, StringComparison.InvariantCultureIgnoreCase))
                        {
                            staging.ContentMargin = "-30,5,0,0";
                        }

                        // A name that matches none of these checks keeps the margin it already
                        // had, which is "0,5,0,0" by default.
                        if (string.Equals(staging.StagingName, StageInformation.TriggerLabel, StringComparison.InvariantCultureIgnoreCase))
                        {
                            staging.ContentMargin = "-30,5,0,0";
                        }
                        else if (string.Equals(staging.StagingName, StageInformation.ListMetaDataStage, StringComparison.InvariantCultureIgnoreCase))
                        {
                            staging.ContentMargin = "-45,5,0,0";
                        }
                        else if (string.Equals(staging.StagingName, StageInformation.ExecutionTitle, StringComparison.InvariantCultureIgnoreCase))
                        {
                            staging.ContentMargin = "-45,5,0,0";
                        }
                        else if (string.Equals(staging.StagingName, StageInformation.SchedulerLabel, StringComparison.InvariantCultureIgnoreCase) ||
                            string.Equals(staging.StagingName, StageInformation.ISchedulerLabel, StringComparison.InvariantCultureIgnoreCase))
                        {
                            // Both scheduler label variants share one margin.
                            staging.ContentMargin = "-35,5,0,0";
                        }
                        else if (string.Equals(staging.StagingName, StageInformation.ListMetaDataLabel, StringComparison.InvariantCultureIgnoreCase))
                        {
                            staging.ContentMargin = "-30,5,0,0";
                        }
                        else if (string.Equals(staging.StagingName, StageInformation.FinalStageLabel, StringComparison.InvariantCultureIgnoreCase))
                        {
                            staging.ContentMargin = "-30,5,0,0";
                        }
                    }
                }
            }
            catch (Exception ex)
            {
            }
        }
    }

    /// <summary>
    /// Staging Model
    /// </summary>
    public class StagingModel : SPUIManagement.Wizards.Views.ViewModelBase
    {
        /// <summary>
        /// Defaults to 1, so a stage counts as the first one only when RowIndex is set to 0
        /// explicitly.
        /// </summary>
        private int _rowIndex = 1;
        private string _stagingName = string.Empty;
        private bool _isActive = false;
        private bool _isCurrentStage = false;
        /// <summary>
        /// Width and margin are stored as text; the view model writes them already formatted, such
        /// as "280" or "-30,5,0,0".
        /// </summary>
        private string _itemWidth = "280";
        private string _itemMargin = "0,5,0,0";

        /// <summary>
        /// Gets or sets the stage index
        /// </summary>
        public int RowIndex
        {
            get
            {
                return this._rowIndex;
            }

            set
            {
                // Each setter raises its notification even when the value is unchanged, so bound
                // views refresh on every assignment.
                this._rowIndex = value;
                this.OnPropertyChanged("RowIndex");
            }
        }

        /// <summary>
        /// Gets or sets Name of the stage
        /// </summary>
        public string StagingName
        {
            get
            {
                return this._stagingName;
            }

            set
            {
                this._stagingName = value;
                this.OnPropertyChanged("StagingName");
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether stage is actived or not
        /// </summary>
        public bool IsActive
        {
            get
            {
                return this._isActive;
            }

            set
            {
                this._isActive = value;
                this.OnPropertyChanged("IsActive");
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether stage is current stage or not
        /// </summary>
        public bool IsCurrentStage
        {
            get
            {
                return this._isCurrentStage;
            }

            set
            {
                this._isCurrentStage = value;
                this.OnPropertyChanged("IsCurrentStage");
            }
        }

        /// <summary>
        /// Gets or sets Width of the Stage
        /// </summary>
        public string ItemWidth
        {
            get
            {
                return this._itemWidth;
            }

            set
            {
                this._itemWidth = value;
                this.OnPropertyChanged("ItemWidth");
            }
        }

        /// <summary>
        /// Gets or sets Content margin of the Stage
        /// </summary>
        public string ContentMargin
        {
            get
            {
                return this._itemMargin;
            }

            set
            {
                this._itemMargin = value;
                this.OnPropertyChanged("ContentMargin");
            }
        }
    }
}
