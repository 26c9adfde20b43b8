/*
 * Lets the user choose how migrated items treat content that already exists at the target, for one
 * source/target pair in the moving page's task settings. On load it finds the matching ExportItems
 * row and sets the folder, replace, merge and apply-all controls from it and from the list-level
 * replace flag. OK copies the controls into the page's fields, and Save writes them into the
 * task's item and file options and into every live ExportItems row with the same source URL. OK
 * then collapses the host page's DialogBorder, while Close collapses it without saving.
 * chk_Checked keeps the Replace and Merge choices opposite.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using SPUIManagement.SPUIPage;
using Pelvera.XPlica.Exporting.Model;
using static SPUIManagement.SPUIPage.ExportItemKeys;
using ItemOptions = Pelvera.XPlica.Exporting.Model.ItemOptions;
using FileOptions = Pelvera.XPlica.Exporting.Model.FileOptions;

namespace SPUIManagement.Dialogs
{
	/// <summary>
	/// Interaction logic for ListMigrationOptionsPage.xaml
	/// </summary>
	public partial class ListMigrationOptionsPage : Page
	{
		private string _folderTraversalOption = string.Empty;
		private string _siteTraversalOption = string.Empty;
		private string _traversalOptions = string.Empty;
		private bool _isFolderUrl = true;
		private bool _enableOptions = true;
		private bool _createRootFolder = true;
		private string _uniqueColumn = string.Empty;
		private string _existingOption = string.Empty;
		private bool _createUnavailableFolder = true;
		private bool _isLibrary = false;
		private bool _applyAll = false;
		private bool _replace = false;
		private bool _createNewversion = false;
		private string _siteCreationOption = "";
		private List<string> _listColumns = new List<string>();
		/// <summary>
		/// Host page: it supplies TaskSettings, and collapsing its DialogBorder is how this dialog
		/// closes.
		/// </summary>
		SPUIManagement.SPUIPage.MovingPage _movingPage;
		private string _sourceUrl = string.Empty;
		private string _targetUrl = string.Empty;
		/// <summary>
		/// Taken from the moving page in the first constructor; Load and Save read and write
		/// through it.
		/// </summary>
		private TaskSettings _taskSettings;

		/// <summary>
		/// The source and target URLs together are the key that Load and Save pass to
		/// ExportItems.Find.
		/// </summary>
		public ListMigrationOptionsPage(MovingPage movingPage, string sourceURL, string targetURL)
		{
			_movingPage = movingPage;
			_taskSettings = _movingPage.TaskSettings;
			_sourceUrl = sourceURL;
			_targetUrl = targetURL;
			InitializeComponent();
		}

		/// <summary>
		/// Sets only captions and panel visibility for the context; the moving page, task settings
		/// and URLs stay unset here.
		/// </summary>
		public ListMigrationOptionsPage(bool isFolderUrl, bool enableOptions, bool isLibrary, bool isListExists)
		{
			this.InitializeComponent();
			this._isFolderUrl = isFolderUrl;
			this._enableOptions = enableOptions;
			this._isLibrary = isLibrary;
			// Panel2 starts hidden and is shown only in the folder-URL branch below.
			Panel2.Visibility = Visibility.Collapsed;

			if (isFolderUrl)
			{
				migrationOptionLabel.Text = SPUIPageUIStrings._0Details;
				Title = SPUIPageUIStrings._0Details;
				BannerTxtBlk.Text = SPUIPageUIStrings._0CustomizeImportItemOption;
				chkApplyAll.Content = SPUIPageUIStrings._0ApplyToallItemsbelow;
				chkReplace.Content = SPUIPageUIStrings._0ReplaceTheExisting;
				chkMerge.Content = SPUIPageUIStrings._0MergeTheItemWith;
				Panel2.Visibility = Visibility.Visible;
				ListPanel.Visibility = Visibility.Collapsed;
			}
			else
			{
				migrationOptionLabel.Text = SPUIPageUIStrings._0Options;
				Title = SPUIPageUIStrings._0Options;
				BannerTxtBlk.Text = SPUIPageUIStrings._0CustomizeItemOption;
				chkApplyAll.Content = SPUIPageUIStrings._0ApplytoAlltheItems;
				chkReplace.Content = SPUIPageUIStrings._0ReplacetheExistingItem;
				chkMerge.Content = SPUIPageUIStrings._0MergetheItemWith;
				ListPanel.Visibility = Visibility.Visible;
			}
			// Runs after the list branch and overwrites its item wording with document wording, so
			// a library that is not a folder URL ends with document captions.
			if (isLibrary && !isFolderUrl)
			{
				migrationOptionLabel.Text = SPUIPageUIStrings._0Options;
				Title = SPUIPageUIStrings._0Options;
				BannerTxtBlk.Text = SPUIPageUIStrings._0CustomizeDocumentOption;
				chkApplyAll.Content = SPUIPageUIStrings._0ApplytoAlltheDocuments;
				chkReplace.Content = SPUIPageUIStrings._0ReplacetheExistingDocument;
				chkMerge.Content = SPUIPageUIStrings._0MergetheDocumentWith;
			}
			// Replaces only the title, banner and apply-all caption; migrationOptionLabel and the
			// replace and merge captions keep the values set above.
			if (!enableOptions)
			{
				if (isLibrary)
				{
					Title = SPUIPageUIStrings._0DetailsOfExistingDocuments;
					BannerTxtBlk.Text = SPUIPageUIStrings._0ExistingDocuments;
					chkApplyAll.Content = SPUIPageUIStrings._0ApplytoAlltheExistingDocuments;
				}
				else
				{
					Title = SPUIPageUIStrings._0DetailsOfExistingFolders;
					BannerTxtBlk.Text = SPUIPageUIStrings._0ExistingFolders;
					chkApplyAll.Content = SPUIPageUIStrings._0ApplytoAlltheExistingFolders;
				}
			}
		}
		public string TraversalOptions
		{
			get { return _traversalOptions; }
			set { _traversalOptions = value; }
		}

		public string FolderTraversalOption
		{
			get { return _folderTraversalOption; }
			set { _folderTraversalOption = value; }
		}


		public string SiteTraversalOption
		{
			get { return _siteTraversalOption; }
			set { _siteTraversalOption = value; }
		}

		public string SiteCreationOption
		{
			get { return _siteCreationOption; }
			set { _siteCreationOption = value; }
		}

		public string UniqueColumn
		{
			get { return _uniqueColumn; }
			set { _uniqueColumn = value; }
		}

		public string ExistingOption
		{
			get { return _existingOption; }
			set { _existingOption = value; }
		}

		public bool CreateRootFolder
		{
			get { return _createRootFolder; }
			set { _createRootFolder = value; }
		}

		public bool CreateUnavailableFolder
		{
			get { return _createUnavailableFolder; }
			set { _createUnavailableFolder = value; }
		}

		public bool ApplyAll
		{
			get { return _applyAll; }
			set { _applyAll = value; }
		}
		public bool Replace
		{
			get { return _replace; }
			set { _replace = value; }
		}

		public List<string> AvailableColumns
		{
			get { return _listColumns; }
			set { _listColumns = value; }
		}

		public bool CreateNewVersion
		{
			get { return _createNewversion; }
			set { _createNewversion = value; }
		}

		/// <summary>
		/// Pushes the fields back into the controls. The radio buttons are synced only if chkMerge
		/// is already checked; for example, with _existingOption equal to ReplaceExisting and merge
		/// unchecked, no radio button changes.
		/// </summary>
		private void InvalidateControls()
		{
			if (_enableOptions)
				ListPanel.Visibility = Visibility.Visible;
			else if (!_enableOptions)
				ListPanel.Visibility = Visibility.Collapsed;

			chkFolderCreateOption.IsChecked = _createRootFolder;
			if (_applyAll)
				chkApplyAll.IsChecked = true;
			else
				chkApplyAll.IsChecked = false;
			if (_replace)
				chkReplace.IsChecked = true;
			else
				chkReplace.IsChecked = false;

			if (chkMerge.IsChecked == true)
			{
				if (_existingOption == SkipExisting)
				{
					chkMerge.IsChecked = true;
					SkipRadioButton.IsChecked = true;
				}
				else if (_existingOption == ReplaceExisting)
				{
					chkMerge.IsChecked = true;
					ReplaceRadioButton.IsChecked = true;
				}
				else if (_existingOption == CreateNewVersionOption)
				{
					chkMerge.IsChecked = true;
					NewVersionRadioButton.IsChecked = true;
				}

			}
		}

		private void Load()
		{
			// The casts below need the row's values to be a string or a bool; a DBNull value
			// throws InvalidCastException.
			DataRow drow = this._taskSettings.ExportItems.Find(_sourceUrl, _targetUrl);

			this.TraversalOptions = (string)drow[TraversalOptionsColumn];
			this.ExistingOption = (string)drow[ExistingOptionColumn];
			this.CreateRootFolder = (bool)drow[CreateRootFolderColumn];
			this.CreateUnavailableFolder = (bool)drow[CreateUnavailableFolderColumn];
			this.ApplyAll = (bool)drow[ApplyAllColumn];
			this.Replace = (bool)drow[ReplaceExisting];

			if (CreateRootFolder)
			{
				chkFolderCreateOption.IsChecked = true;
			}
			else if (!CreateRootFolder)
			{
				chkFolderCreateOption.IsChecked = false;
			}

			// The Replace checkbox follows the task-wide list-level flag, not the Replace value
			// just read from the row.
			if (_taskSettings.IsListLevelMigrationReplaceList)
				chkReplace.IsChecked = true;
			else if (!_taskSettings.IsListLevelMigrationReplaceList)
				chkReplace.IsChecked = false;

			// Merge is forced on whenever list-level replace is off, so the two checkboxes start
			// as opposites.
			if (!_taskSettings.IsListLevelMigrationReplaceList)
				chkMerge.IsChecked = true;

			// ExistingOption holds one value, so at most one of these independent ifs selects a
			// radio button. The merge panel is enabled only while merge is checked.
			if (chkMerge.IsChecked == true)
			{
				if (ExistingOption == NewVersionOption)
				{
					NewVersionRadioButton.IsChecked = true;
				}
				if (ExistingOption == SkipExisting)
				{
					SkipRadioButton.IsChecked = true;
				}
				if (ExistingOption == ReplaceExisting)
				{
					ReplaceRadioButton.IsChecked = true;
				}
				ItemMergePanel.IsEnabled = true;
			}
			else if (chkMerge.IsChecked == false)
			{
				ItemMergePanel.IsEnabled = false;
			}

			if (ApplyAll)
			{
				chkApplyAll.IsChecked = true;
			}
			else if (!ApplyAll)
			{
				chkApplyAll.IsChecked = false;
			}
		}

		/// <summary>
		/// Turns the control state into properties and task-wide item and file options, then copies
		/// the result into each matching ExportItems row.
		/// </summary>
		private void Save()
		{
			DataRow drow;
			if (chkFolderCreateOption.IsChecked == true)
				CreateRootFolder = true;
			else
				CreateRootFolder = false;

			if (chkReplace.IsChecked == true)
			{
				this._taskSettings.IsListLevelMigrationReplaceList = true;
				Replace = true;
			}
			else if (chkReplace.IsChecked == false)
			{
				this._taskSettings.IsListLevelMigrationReplaceList = false;
				Replace = false;
			}

			// With merge unchecked, ExistingOption and the item and file options keep their
			// earlier values. Each radio button sets the item and the file option together so the
			// two stay in step.
			if (chkMerge.IsChecked == true)
			{
				if (NewVersionRadioButton.IsChecked == true)
				{
					ExistingOption = NewVersionOption;
					this._taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.CreateNewVersion;
					this._taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.CreateNewVersion;
				}
				if (SkipRadioButton.IsChecked == true)
				{
					ExistingOption = SkipExisting;
					this._taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.Skip;
					this._taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.Skip;
				}
				if (ReplaceRadioButton.IsChecked == true)
				{
					ExistingOption = ReplaceExisting;
					this._taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.Replace;
					this._taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.Replace;
				}
			}
			// Only the found row's SourceUrl is compared in the loop, so rows with the same source
			// but other targets are updated too.
			drow = this._taskSettings.ExportItems.Find(_sourceUrl, _targetUrl);
			foreach (DataRow drowItem in this._taskSettings.ExportItems.ContentTable.Rows)
			{
				// Rows are skipped when their RowState, as a string, equals RowStateDelete.
				if (drowItem.RowState.ToString() != RowStateDelete && drow[SourceUrl].ToString() == drowItem[SourceUrl].ToString())
				{
					drowItem[ExistingOptionColumn] = ExistingOption;
					// The found row's object type decides this branch for every matched row, not
					// each row's own type.
					if (Convert.ToInt32(drow[ObjectTypeColumn]) == (int)ObjectType.Folder)
						drowItem[CreateRootFolderColumn] = CreateRootFolder;
					else
						drow[CreateRootFolderColumn] = false;

					// The numeric order of ObjectType decides this: types below ItemsNoAttachments
					// take CreateUnavailableFolder, and the rest get false.
					if (Convert.ToInt32(drow[ObjectTypeColumn]) < (int)ObjectType.ItemsNoAttachments)
						drowItem[CreateUnavailableFolderColumn] = CreateUnavailableFolder;
					else
						drowItem[CreateUnavailableFolderColumn] = false;

					if (chkApplyAll.IsChecked == true)
						drowItem[ApplyAllColumn] = true;
					else
						drowItem[ApplyAllColumn] = false;
					drowItem[ReplaceExisting] = Replace;
				}
			}
		}

		/// <summary>
		/// Copies the control state into the fields before Save. TraversalOptions is set from
		/// FolderTraversalOption, which no control on this page sets.
		/// </summary>
		private void OkButton_Click(object sender, RoutedEventArgs e)
		{
			TraversalOptions = FolderTraversalOption;
			// The cast needs the checkbox to be checked or unchecked; a null (indeterminate)
			// IsChecked throws InvalidOperationException.
			this._createRootFolder = (bool)chkFolderCreateOption.IsChecked;
			if (chkApplyAll.IsChecked == true)
				_applyAll = true;
			else
				_applyAll = false;
			if (chkReplace.IsChecked == true)
				_replace = true;
			else
				_replace = false;
			if (chkMerge.IsChecked == true)
			{
				if (SkipRadioButton.IsChecked == true)
				{
					_existingOption = SkipExisting;
				}
				else if (ReplaceRadioButton.IsChecked == true)
				{
					_existingOption = ReplaceExisting;
				}
				else if (NewVersionRadioButton.IsChecked == true)
				{
					_existingOption = CreateNewVersionOption;
				}
				// Set to true whenever merge is checked, whichever radio button is selected.
				_createNewversion = true;
			}
			// Save reads the checkboxes again itself, and it runs before the dialog is hidden.
			Save();
			_movingPage.DialogBorder.Visibility = Visibility.Collapsed;
		}

		/// <summary>
		/// Closes without calling Save, so control changes are not stored.
		/// </summary>
		private void CloseButton_Click(object sender, RoutedEventArgs e)
		{
			_movingPage.DialogBorder.Visibility = Visibility.Collapsed;
		}

		/// <summary>
		/// Load runs on each Loaded event, so the controls are refreshed from the row whenever the
		/// page is shown.
		/// </summary>
		private void ListMigrationOptionsPage_Loaded(object sender, RoutedEventArgs e)
		{
			Load();
		}

		private void chkToplevelfolder_Click(object sender, RoutedEventArgs e)
		{
		}

		/// <summary>
		/// Keeps Replace and Merge opposite and enables the merge choices only with Merge. The null
		/// check covers the handler firing before these controls are assigned while the XAML is
		/// still loading.
		/// </summary>
		private void chk_Checked(object sender, RoutedEventArgs e)
		{
			if (chkReplace != null && ItemMergePanel != null)
			{
				if (chkReplace.IsChecked == true)
				{
					chkMerge.IsChecked = false;
					ItemMergePanel.IsEnabled = false;
				}
				else if (chkReplace.IsChecked == false)
				{
					chkMerge.IsChecked = true;
					ItemMergePanel.IsEnabled = true;
				}
			}
		}
	}
}
