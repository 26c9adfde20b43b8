/*
 * Option panel, shown inside a MovingPage's dialog border, for how one source site migrates to one
 * target site. Load reads the export row keyed by the source and target URLs from the page's
 * TaskSettings into radio buttons, the apply-to-all box and the template combo. Save writes the
 * choices back and may copy them to rows sharing the source URL. OK runs Save and hides the
 * border; Cancel only hides it. The template combo and the load-templates button share one list
 * whose index 0 is a prompt entry meaning no template.
 */
using DMSHome.Pages;
using DockitMigrator.Languages;
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.Utilities.RequestManagement;
using Pelvera.XPlica;

namespace SPUIManagement.Dialogs
{
	/// <summary>
	/// Interaction logic for SiteMigrationOptionPage.xaml
	/// </summary>
	public partial class SiteMigrationOptionPage : System.Windows.Controls.Page
	{

		private SPUIManagement.SPUIPage.MovingPage _page = new SPUIManagement.SPUIPage.MovingPage();
		private string _sourceURL = "";
		private string _targetURL = "";

		/// <summary>
		/// Backing list for SiteTemplateCombo; Load and the load-templates handler each clear and
		/// refill it, keeping the prompt at index 0.
		/// </summary>
		List<string> templates = new System.Collections.Generic.List<string>();


		public SiteMigrationOptionPage(SPUIManagement.SPUIPage.MovingPage page, string sourceURL, string targetURL)
		{
			InitializeComponent();
			_page = page;
			_sourceURL = sourceURL;
			_targetURL = targetURL;
		}

		private async void LoadTemplatesButton_Click(object sender, RoutedEventArgs e)
		{
			MainViewModel model = ((Application.Current.MainWindow as DockitMigrator.MainWindow).Navigation.Content as DMSHome.Pages.Home).MainViewModel;

			templates.Clear();

			// Reuses the page's target client context when it has a web. Otherwise it connects
			// through the explorer view without loading the explorer and reads templates from the
			// connection's target context. The list was cleared first, so repeated clicks add no
			// duplicates.
			if (_page._targetClaimsContext._spContext != null && _page._targetClaimsContext._spContext.Web != null)
			{
				var result = await _page._targetClaimsContext._spContext.Web.GetWebTemplates();
				foreach (var t in result)
				{
					templates.Add(t.TemplateTitle);
				}
			}
			else
			{
				await model.ExplorerView.ConnectWithEditMode(loadExplorer: false);
				if (model.SPConnectionViewModel._spConnectionViewModel._sptargetContext != null)
				{
					var result = await model.SPConnectionViewModel._spConnectionViewModel._sptargetContext.Web.WebTemplates;
					foreach (var t in result)
					{
						templates.Add(t.Title);
					}

				}

			}
			// The prompt is inserted after the fetch, so index 0 still means no template.
			// ItemsSource is nulled first because assigning the same List instance again would not
			// make the combo re-read it.
			templates.Insert(0, LanguageResources.SiteMigrationOptionPage_LoadTemplatesButton_Click);
			SiteTemplateCombo.ItemsSource = null;
			SiteTemplateCombo.ItemsSource = templates;
			SiteTemplateCombo.SelectedIndex = 0;
		}
		/// <summary>
		/// Writes the dialog choices into the export row for this source and target pair, then,
		/// when apply-to-all is checked, copies them onto every other non-deleted row with the same SourceURL.
		/// </summary>
		public void Save()
		{
			DataRow Row = _page.TaskSettings.ExportItems.Find(_sourceURL, _targetURL);
			if (Row != null)
			{
				// A null IsChecked leaves CreateSubSite as stored.
				if (RdbCreateAsSubSite.IsChecked == true)
				{
					Row["CreateSubSite"] = true;
				}
				else if (RdbCreateAsSubSite.IsChecked == false)
				{
					Row["CreateSubSite"] = false;
				}
				// The list option and import flags change only when merging; other site modes keep
				// the row's earlier ListOption.
				if (RdbMergerSite.IsChecked == true)
				{
					if (RdbOverWriteList.IsChecked == true)
					{
						Row["ListOption"] = dmProfile.XML.BY_OVERWRITE;
						_page.TaskSettings.SiteOptions.ReplaceAvailableList = true;
						_page.TaskSettings.IsImportList = true;
					}
					else if (RdbRetainAndMergeList.IsChecked == true)
					{
						Row["ListOption"] = dmProfile.XML.BY_RETAILMERGE;
						_page.TaskSettings.SiteOptions.ReplaceAvailableList = false;
						_page.TaskSettings.IsImportList = true;
					}
					else if (RdbDoNotOverWriteList.IsChecked == true)
					{
						Row["ListOption"] = dmProfile.XML.BY_DONOTOVERWRITE;
						_page.TaskSettings.IsImportList = false;
					}
				}
				// Runs after the sub-site write, so Replace stores SiteOption true and
				// CreateSubSite true. Load reads this back as Replace because SiteOption takes
				// precedence there.
				if (RdbReplaceSite.IsChecked == true)
				{
					Row["SiteOption"] = true;
					Row["CreateSubSite"] = true;
				}
				else if (RdbReplaceSite.IsChecked == false)
				{
					Row["SiteOption"] = false;
				}

				// Index 0 is the prompt, stored as 'None' so Load shows the prompt instead of
				// adding a second entry.
				Row["SiteTemplateCode"] = SiteTemplateCombo.SelectedIndex == 0 ? "None" : SiteTemplateCombo.Text.Trim();
				Row["SourceTemplate"] = SourceTemplateTxtBlk.Text;
				Row["TargetTemplate"] = TargetTemplateTxtBlk.Text;

				Row["UserOption"] = chkApplyAll.IsChecked == true;

				if (chkApplyAll.IsChecked == true)
				foreach (DataRow _Row in _page.TaskSettings.ExportItems.ContentTable.Rows)
				{
					// Deleted rows are skipped because reading their fields throws. The edited row
					// matches itself and is rewritten with its own values. PermissionOption and
					// Remarks are copied as stored, since this dialog does not set them.
					if (_Row.RowState.ToString() != "Deleted")
						if (object.Equals(Row["SourceURL"], _Row["SourceURL"]))
						{
							if (Row["ListOption"] != null)
							{
								_Row["ListOption"] = Row["ListOption"].ToString();
							}
							if (Row["CreateSubSite"] != null)
							{
								_Row["CreateSubSite"] = bool.Parse(Row["CreateSubSite"].ToString());
							}
							if (Row["SiteTemplateCode"] != null)
							{
								_Row["SiteTemplateCode"] = Row["SiteTemplateCode"].ToString();
							}
							if (Row["UserOption"] != null)
							{
								_Row["UserOption"] = bool.Parse(Row["UserOption"].ToString());
							}
							if (Row["SiteOption"] != null)
							{
								_Row["SiteOption"] = bool.Parse(Row["SiteOption"].ToString());
							}
							if (Row["PermissionOption"] != null)
							{
								_Row["PermissionOption"] = bool.Parse(Row["PermissionOption"].ToString());
							}
							if (Row["SourceTemplate"] != null)
							{
								_Row["SourceTemplate"] = Row["SourceTemplate"].ToString();
							}
							if (Row["TargetTemplate"] != null)
							{
								_Row["TargetTemplate"] = Row["TargetTemplate"].ToString();
							}
							if (Row["Remarks"] != null)
							{
								_Row["Remarks"] = Row["Remarks"].ToString();
							}

						}
				}
			}
		}
		public void Load()
		{
			// When no row is found, these defaults stand: no list option, no sub-site,
			// apply-to-all unchecked, empty templates and remarks.
			DataRow Row = _page.TaskSettings.ExportItems.Find(_sourceURL, _targetURL);
			string listOption = "";
			bool createSubSite = false;
			string siteTemplateCode = "";
			bool userOption = false;
			bool siteOption = false;
			string sourceSiteTemplate = "";
			string targetSiteTemplate = "";
			string remarks = "";
			if (Row != null)
			{
				if (Row["ListOption"] != null)
				{
					listOption = Row["ListOption"].ToString();
				}

				if (Row["CreateSubSite"] != null)
				{
					createSubSite = bool.Parse(Row["CreateSubSite"].ToString());
				}

				if (Row["SiteTemplateCode"] != null)
				{
					siteTemplateCode = Row["SiteTemplateCode"].ToString();
				}
				if (Row["UserOption"] != null)
				{
					userOption = bool.Parse(Row["UserOption"].ToString());
				}
				if (Row["SiteOption"] != null)
				{
					siteOption = bool.Parse(Row["SiteOption"].ToString());
				}
				if (Row["PermissionOption"] != null)
				{
					bool.Parse(Row["PermissionOption"].ToString());
				}

				if (Row["SourceTemplate"] != null)
				{
					sourceSiteTemplate = Row["SourceTemplate"].ToString();
				}
				if (Row["TargetTemplate"] != null)
				{
					targetSiteTemplate = Row["TargetTemplate"].ToString();
				}
				if (Row["Remarks"] != null)
				{
					remarks = Row["Remarks"].ToString();
				}
			}
			// Empty remarks show the options; the template panel appears only when source and
			// target template names differ, ignoring case. Non-empty remarks hide both panels and
			// put the not-on-target text in place of the target template.
			if (string.IsNullOrEmpty(remarks))
			{
				OptionsPanel.Visibility = Visibility.Visible;
				SourceTemplateTxtBlk.Text = sourceSiteTemplate;
				TargetTemplateTxtBlk.Text = targetSiteTemplate;

				if (string.Equals(sourceSiteTemplate, targetSiteTemplate, StringComparison.InvariantCultureIgnoreCase))
				{
					TemplateGrid.Visibility = Visibility.Collapsed;
				}
				else
				{
					TemplateGrid.Visibility = Visibility.Visible;
				}
			}
			else
			{
				TemplateGrid.Visibility = Visibility.Collapsed;
				OptionsPanel.Visibility = Visibility.Collapsed;
				TargetTemplateTxtBlk.Text = LanguageResources.SiteMigrationOptionPage_Load_NotExistOnTarget;
			}
			// Precedence is SiteOption, then CreateSubSite, then merge with its list option.
			// Example: SiteOption false, CreateSubSite false and ListOption BY_OVERWRITE check
			// merge and overwrite list.
			if (siteOption)
			{
				RdbReplaceSite.IsChecked = true;
			}
			else if (createSubSite)
			{
				RdbCreateAsSubSite.IsChecked = true;
			}
			else
			{
				RdbMergerSite.IsChecked = true;
				if (listOption == dmProfile.XML.BY_OVERWRITE)
				{
					RdbOverWriteList.IsChecked = true;
				}
				else if (listOption == dmProfile.XML.BY_RETAILMERGE)
				{
					RdbRetainAndMergeList.IsChecked = true;

				}
				else if (listOption == dmProfile.XML.BY_DONOTOVERWRITE)
				{
					RdbDoNotOverWriteList.IsChecked = true;
				}

			}
			if (userOption)
			{
				chkApplyAll.IsChecked = true;
			}
			else
			{
				chkApplyAll.IsChecked = false;
			}
			// A stored code other than 'None' is appended at index 1 and selected, so what Save
			// wrote comes back selected.
			templates.Clear();
			templates.Add(LanguageResources.SiteMigrationOptionPage_LoadTemplatesButton_Click);
			if (string.Equals(siteTemplateCode, "None", StringComparison.InvariantCultureIgnoreCase))
			{
				SiteTemplateCombo.ItemsSource = templates;
				SiteTemplateCombo.SelectedIndex = 0;
			}
			else
			{
				templates.Add(siteTemplateCode);
				SiteTemplateCombo.ItemsSource = templates;
				SiteTemplateCombo.SelectedIndex = 1;
			}
		}

		private void OKButton_Click(object sender, RoutedEventArgs e)
		{
			Save();
			// Hiding the owning page's DialogBorder is how this panel closes.
			_page.DialogBorder.Visibility = Visibility.Collapsed;
		}

		private void CancelButton_Click(object sender, RoutedEventArgs e)
		{
			_page.DialogBorder.Visibility = Visibility.Collapsed;
		}

		private void SiteMigrationOptionPage_Loaded(object sender, RoutedEventArgs e)
		{
			Load();
		}


		private void Rdb_Checked(object sender, RoutedEventArgs e)
		{
			// Shared Checked handler. The null check covers events raised during
			// InitializeComponent before RdbMergerSite is assigned. The list panel is usable only
			// while merge is selected.
			if (RdbMergerSite != null)
				if (RdbMergerSite.IsChecked == true)
				{
					ListPanel.IsEnabled = true;
				}
				else
				{
					ListPanel.IsEnabled = false;
				}
		}
	}
}
