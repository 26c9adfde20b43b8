/*
 * Holds a migration job's site, list and folder choices as bindable flags. The constructor taking
 * ProjectSettings stores them, and Load turns the stored options into flags set to true. With the
 * parameterless constructor there are no settings, so Load does nothing. BindSettings copies the
 * ten flags of a given instance into a new one that has no settings. Every setter raises a change
 * notification under its own name, even when the value does not change.
 */
using System;
using System.IO;
using System.Runtime.CompilerServices;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Properties;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public class BatchFileSettingsViewModel : ViewModelBase
    {
        #region Properties

        public bool CreateSite
        {
            get { return _createSite; }
            set { this._createSite = value;
                this.OnPropertyChanged("CreateSite");
            }
        }

        public bool MergeSite
        {
            get { return _mergeSite; }
            set { this._mergeSite = value;
                this.OnPropertyChanged("MergeSite");
            }
        }

        public bool OverwriteSite
        {
            get { return _overwriteSite; }
            set { this._overwriteSite = value;
                this.OnPropertyChanged("OverwriteSite");
            }
        }

        public bool RetainSite
        {
            get { return _retainSite; }
            set { this._retainSite = value;
                this.OnPropertyChanged("RetainSite");
            }
        }

        public bool LeaveSite
        {
            get { return _leaveSite; }
            set { this._leaveSite = value;
                this.OnPropertyChanged("LeaveSite");
            }
        }

        public bool ReplaceSite
        {
            get { return _replaceSite; }
            set { this._replaceSite = value;
                this.OnPropertyChanged("ReplaceSite");
            }
        }

        public bool ReplaceList
        {
            get { return _replaceList; }
            set { this._replaceList = value;
                this.OnPropertyChanged("ReplaceList");
            }
        }

        public bool MergeList
        {
            get { return _mergeList; }
            set { this._mergeList = value;
                this.OnPropertyChanged("MergeList");
            }
        }

        public bool YesToCreateOption
        {
            get { return _yesToCreateOption; }
            set { this._yesToCreateOption = value;
                this.OnPropertyChanged("YesToCreateOption");
            }
        }

        public bool NoToCreateOption
        {
            get { return _noToCreateOption; }
            set { this._noToCreateOption = value;
                this.OnPropertyChanged("NoToCreateOption");
            }
        }

        #endregion Properties

        #region Fields

        private bool _createSite;

        private bool _mergeSite;
       
        /// <summary>
        /// OverwriteSite is the only flag that starts true; Load never sets any flag to false, so
        /// it is still true after Load.
        /// </summary>
        private bool _overwriteSite = true;

        private bool _retainSite;

        private bool _leaveSite;

        private bool _replaceSite;

        private bool _replaceList;

        private bool _mergeList;

        private bool _yesToCreateOption;

        private bool _noToCreateOption;

        /// <summary>
        /// This is null when the parameterless constructor is used; Load checks for that and then
        /// sets nothing.
        /// </summary>
        private ProjectSettings _settings;

        #endregion Fields

        #region Methods

        /// <summary>
        /// Load Method
        /// </summary>
        public void Load()
        {
            try
            {
                var jobSettings = _settings;

                // The site option selects one of CreateSite, MergeSite or ReplaceSite, and only a
                // merge also reads the list option. Example: MergeSite with
                // ListMigrationOption.LeaveAsIs sets both MergeSite and LeaveSite to true. An
                // option that matches no branch sets nothing.
                if (jobSettings != null && jobSettings.SiteMigrationOption != null)
                {
                    if (jobSettings.SiteMigrationOption.MigrationOption == SiteOption.CreateAsSubSite)
                    {
                        this.CreateSite = true;
                    }
                    else if (jobSettings.SiteMigrationOption.MigrationOption == SiteOption.MergeSite)
                    {
                        this.MergeSite = true;

                        if (jobSettings.SiteMigrationOption.ListMigrationOption == ListMigrationOption.DeleteAndCreate)
                        {
                            this.OverwriteSite = true;
                        }

                        else if (jobSettings.SiteMigrationOption.ListMigrationOption == ListMigrationOption.LeaveAsIs)
                        {
                            this.LeaveSite = true;
                        }

                        else if (jobSettings.SiteMigrationOption.ListMigrationOption == ListMigrationOption.MergeSite)
                        {
                            this.RetainSite = true;
                        }
                        
                    }

                    else if (jobSettings.SiteMigrationOption.MigrationOption == SiteOption.DeleteAndCreate)
                    {
                        this.ReplaceSite = true;
                    }
                }

                // List options are read independently of the site block above, so flags from both
                // groups can be true after one Load.
                if (jobSettings != null && jobSettings.ListMigrationOption != null)
                {
                    if (jobSettings.ListMigrationOption.MigrationOption == ListMigrationOption.DeleteAndCreate)
                    {
                        this.ReplaceList = true;
                    }

                    else if (jobSettings.ListMigrationOption.MigrationOption == ListMigrationOption.MergeSite)
                    {
                        this.MergeList = true;
                    }

                    else if (jobSettings.SiteMigrationOption?.MigrationOption == SiteOption.DeleteAndCreate)
                    {
                        this.ReplaceSite = true;
                    }
                }

                // When FolderOptions exist, exactly one of YesToCreateOption and NoToCreateOption
                // is set to true; when they are missing, both keep their current values.
                if (jobSettings != null && jobSettings.FolderOptions != null)
                {
                    if (jobSettings.FolderOptions.CreateTopLevelFolder)
                    {
                        this.YesToCreateOption = true;
                    }

                    else
                    {
                        this.NoToCreateOption = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception is logged and swallowed, and flags set before it stay set.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.ModelLogAreaName,
                    Resources.BatchStandConsoleLoadMethodFailedMessage, new[] { ex.Message });
            }
        }
        #endregion Methods

        /// <summary>
        /// Stores the settings without reading them; Load has to be called to fill the flags.
        /// </summary>
        public BatchFileSettingsViewModel(ProjectSettings jobSettings)
        {
            _settings = jobSettings;
        }

        public BatchFileSettingsViewModel()
        {
            //default Constructor for UI display
        }

        /// <summary>
        /// Reads only the argument, not this instance: the ten flags are copied into a new object
        /// whose settings are null, so calling Load on the copy changes nothing. A null argument
        /// throws here, since there is no try block.
        /// </summary>
        public BatchFileSettingsViewModel BindSettings(BatchFileSettingsViewModel viewModel)
        {
            
            // Assigning OverwriteSite from the argument replaces the copy's default of true, so
            // the copy matches the source flag for flag.
            var popupSettingsViewModel = new BatchFileSettingsViewModel()
            {


                CreateSite = viewModel.CreateSite,
                    LeaveSite = viewModel.LeaveSite,
                                MergeList = viewModel.MergeList,
                    MergeSite = viewModel.MergeSite,
                                NoToCreateOption = viewModel.NoToCreateOption,
                    OverwriteSite = viewModel.OverwriteSite,
                                ReplaceList = viewModel.ReplaceList,
                    ReplaceSite = viewModel.ReplaceSite,
                                RetainSite = viewModel.RetainSite,
                    YesToCreateOption = viewModel.YesToCreateOption
            };

            return popupSettingsViewModel;
        }

    }
}
