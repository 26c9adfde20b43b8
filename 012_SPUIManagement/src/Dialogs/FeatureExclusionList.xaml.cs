/*
 * Edits one of three name lists in the moving page's task settings: features, custom columns or
 * custom views, chosen by the ElementType passed to the constructor. On load, the chosen list is
 * written into the rich text box one name per line, and the radio buttons show the matching
 * exclude flag. On OK, the box text is split back into lines and saved, then the moving page's
 * dialog border is hidden. The radio buttons write the exclude flag straight into the settings
 * when clicked, so that choice holds even when the dialog is closed without OK. Close hides the
 * dialog without saving the list.
 */
namespace SPUIManagement.Dialogs
{
    using System;
    using System.Collections.Generic;
    using System.Windows;
    using System.Windows.Controls;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.XPlica.Exporting.Model;
    using System.Linq;
    using SPUIManagement.SPUIPage;

    /// <summary>
    /// Interaction logic for FeatureExclusionList.xaml
    /// </summary>
    public partial class FeatureExclusionList : Page
    {
        /// <summary>
        /// Taken from the moving page; Load reads it, while Save and the radio handlers write into
        /// it.
        /// </summary>
        private TaskSettings _settings;
        private string _referenceColumnName;
        private ElementType _elementType;
        private MovingPage _movingPage;

        public FeatureExclusionList()
        {
            this.InitializeComponent();
        }

        public FeatureExclusionList(ElementType elementType, MovingPage movingPage)
        {
            this.InitializeComponent();
            // Column and view modes replace the banner and tip text and hide TxtBlk1; feature mode
            // keeps the text from the markup.
            if (elementType == ElementType.Column)
            {
                this.BannerTxtBlk.Text = "List of Custom SharePoint Columns";
                this.TipTxtBlk.Text = "You can enclose the name in square brackets if you like to exclude the columns that have that particular name.";
                this.TxtBlk1.Visibility = Visibility.Hidden;
            }
            else if (elementType == ElementType.View)
            {
                this.BannerTxtBlk.Text = "List of Custom SharePoint Views";
                this.TipTxtBlk.Text = "You can enclose the name in square brackets if you like to exclude the views that have that particular name.";
                this.TxtBlk1.Visibility = Visibility.Hidden;
            }

            this._elementType = elementType;
            this._movingPage = movingPage;
            // The parameterless constructor leaves these fields unset, so Load and Save rely on
            // this overload having been used.
            this._settings = _movingPage.TaskSettings;
        }

        /// <summary>
        /// Appends each name followed by "\r", so each lands on its own line in the box, then sets
        /// the radio buttons from the matching exclude flag. Errors are logged rather than shown.
        /// </summary>
        private void Load()
        {
            try
            {
                this.ErrorTxtBlk.Text = string.Empty;

                if (this._elementType == ElementType.Feature)
                {
                    // An empty feature list is first filled by the settings' AddExclusionList, so
                    // the user starts from its entries.
                    if (this._settings.ExcludeManager.ExcludeFeatures.Count == 0)
                    {
                        this._settings.AddExclusionList();
                        foreach (Feature featurelist in this._settings.ExcludeManager.ExcludeFeatures)
                        {
                            // Features without a display name are shown by ID; Save later tells
                            // the two apart by trying to parse each line as a Guid.
                            if (string.IsNullOrEmpty(featurelist.DisplayName))
                            {
                                this.FeatureList.AppendText(featurelist.ID + "\r");
                            }
                            else
                            {
                                this.FeatureList.AppendText(featurelist.DisplayName + "\r");
                            }
                        }
                        this.ExcludeRadioButton.IsChecked = this._settings.ExcludeManager.doesExclude;
                        this.IncludeRadioButton.IsChecked = !this._settings.ExcludeManager.doesExclude;
                    }
                    else
                    {
                        foreach (Feature featurelist in this._settings.ExcludeManager.ExcludeFeatures)
                        {
                            if (string.IsNullOrEmpty(featurelist.DisplayName))
                            {
                                this.FeatureList.AppendText(featurelist.ID + "\r");
                            }
                            else
                            {
                                this.FeatureList.AppendText(featurelist.DisplayName + "\r");
                            }
                        }
                    }

                    this.ExcludeRadioButton.IsChecked = this._settings.ExcludeManager.doesExclude;
                    this.IncludeRadioButton.IsChecked = !this._settings.ExcludeManager.doesExclude;
                }
                else if (this._elementType == ElementType.Column)
                {
                    foreach (string columnName in this._settings.Metadata.Columns)
                    {
                        this.FeatureList.AppendText(columnName + "\r");
                    }
                    this.ExcludeRadioButton.IsChecked = this._settings.Metadata.doesExcludeColumns;
                    this.IncludeRadioButton.IsChecked = !this._settings.Metadata.doesExcludeColumns;
                }
                else if (this._elementType == ElementType.View)
                {
                    foreach (string viewName in this._settings.Metadata.Views)
                    {
                        this.FeatureList.AppendText(viewName + "\r");
                    }
                    this.ExcludeRadioButton.IsChecked = this._settings.Metadata.doesExcludeViews;
                    this.IncludeRadioButton.IsChecked = !this._settings.Metadata.doesExcludeViews;
                }
            }
            catch (Exception exec)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUIManagement: SPUIManagement.SPUIManagement.Dialogs.FeatureExclusion.Load", exec.Message);
            }
        }

        /// <summary>
        /// Rebuilds the chosen list from the box text. The list is cleared, the text is split on
        /// '\r' and '\n' with empty pieces dropped, and each remaining line not already present is
        /// added. For example, "Alpha\r\n\r\nBeta\r\n" yields "Alpha" and "Beta".
        /// </summary>
        private void Save()
        {
            try
            {
                if (this._elementType == ElementType.Feature)
                {
                    this._settings.ExcludeManager.ExcludeFeatures.Clear();
                    System.Windows.Documents.TextRange textRanged = new System.Windows.Documents.TextRange(this.FeatureList.Document.ContentStart, this.FeatureList.Document.ContentEnd);
                    if (textRanged.Text.Length > 0)
                    {
                        foreach (string featurelist in textRanged.Text.Split(new char[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries))
                        {
                            try
                            {
                                // A line that parses as a Guid is passed as Add's second argument
                                // with an empty first one; any other line throws here and is
                                // passed as the first argument instead.
                                Guid checkGuid = new Guid(featurelist.Trim());
                                if (!this._settings.ExcludeManager.Contains(featurelist.Trim()) && !string.IsNullOrEmpty(featurelist))
                                    this._settings.ExcludeManager.Add(string.Empty, featurelist);
                            }
                            catch (Exception)
                            {
                                if (!this._settings.ExcludeManager.Contains(featurelist.Trim()))
                                    this._settings.ExcludeManager.Add(featurelist, string.Empty);
                            }
                        }
                    }
                    // Marks the feature list as set by the user, even when every line was removed.
                    this._settings.ExcludeManager.doesCustomized = true;
                }
                else if (this._elementType == ElementType.Column)
                {
                    // Columns fall back to Default and switch to Customized only when the box has
                    // text. Validate empties a whitespace-only box first, so such a box leaves the
                    // option at Default.
                    this._settings.Metadata.ExportSharePointColumns = ExportSharePointColumnsOptions.Default;
                    this._settings.Metadata.Columns.Clear();
                    System.Windows.Documents.TextRange textRanged = new System.Windows.Documents.TextRange(this.FeatureList.Document.ContentStart, this.FeatureList.Document.ContentEnd);
                    if (textRanged.Text.Length > 0)
                    {
                        this._settings.Metadata.ExportSharePointColumns = ExportSharePointColumnsOptions.Customized;
                        foreach (string columnName in textRanged.Text.Split(new char[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries))
                        {
                            // A name whose trimmed form is already in the list is skipped.
                            if (!this._settings.Metadata.Columns.Contains(columnName.Trim()) && !string.IsNullOrEmpty(columnName))
                                this._settings.Metadata.Columns.Add(columnName);
                        }
                    }
                }
                else if (this._elementType == ElementType.View)
                {
                    // Views follow the same Default-to-Customized rule as columns.
                    this._settings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.Default;
                    this._settings.Metadata.Views.Clear();
                    System.Windows.Documents.TextRange textRanged = new System.Windows.Documents.TextRange(this.FeatureList.Document.ContentStart, this.FeatureList.Document.ContentEnd);
                    if (textRanged.Text.Length > 0)
                    {
                        this._settings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.Customized;
                        foreach (string viewName in textRanged.Text.Split(new char[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries))
                        {
                            if (!this._settings.Metadata.Views.Contains(viewName.Trim()) && !string.IsNullOrEmpty(viewName))
                                this._settings.Metadata.Views.Add(viewName);
                        }
                    }
                }
            }
            catch (Exception exec)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUIManagement: SPUIManagement.SPUIManagement.Dialogs.FeatureExclusion.Save", exec.Message);
            }
        }

        public void ViewMyTextBoxContents()
        {
        }

        /// <summary>
        /// Clears the document when it holds only whitespace, so Save's length check sees no text;
        /// it returns true in every case.
        /// </summary>
        private bool Validate()
        {
            string myContents = new System.Windows.Documents.TextRange(FeatureList.Document.ContentStart, FeatureList.Document.ContentEnd).Text;

            if (string.IsNullOrWhiteSpace(myContents))
            {
                this.FeatureList.Document.Blocks.Clear();
            }

            return true;
        }

        /// <summary>
        /// Save runs before the dialog border is hidden, so the settings hold the new list once the
        /// dialog is gone.
        /// </summary>
        private void OKButton_Click(object sender, RoutedEventArgs e)
        {
            if (Validate())
            {
                this.Save();
                this._movingPage.DialogBorder.Visibility = Visibility.Hidden;
                return;
            }
            this.ErrorTxtBlk.Text = "Please fill all the value/s";
        }

        private void ExcludeRadioButton_Click(object sender, RoutedEventArgs e)
        {
            // Writes only when the exclude button is checked, and then it stores true in the flag
            // for the current element type.
            if ((bool)this.ExcludeRadioButton.IsChecked)
            {
                if (this._elementType == ElementType.Feature)
                {
                    this._settings.ExcludeManager.doesExclude = (bool)this.ExcludeRadioButton.IsChecked;
                }
                else if (this._elementType == ElementType.Column)
                {
                    this._settings.Metadata.doesExcludeColumns = (bool)this.ExcludeRadioButton.IsChecked;
                }
                else if (this._elementType == ElementType.View)
                {
                    this._settings.Metadata.doesExcludeViews = (bool)this.ExcludeRadioButton.IsChecked;
                }
            }
        }

        private void CloseButton_Click(object sender, RoutedEventArgs e)
        {
            this._movingPage.DialogBorder.Visibility = Visibility.Hidden;
        }

        /// <summary>
        /// The list and radio buttons are filled when the page is loaded, not in the constructor.
        /// </summary>
        private void FeatureExclusionList_Loaded(object sender, RoutedEventArgs e)
        {
            this.Load();
        }

        private void IncludeRadioButton_Click(object sender, RoutedEventArgs e)
        {
            // The flag is copied from the exclude button's state rather than the include button's,
            // so it records whether exclusion is still selected.
            if (this._elementType == ElementType.Feature)
            {
                this._settings.ExcludeManager.doesExclude = (bool)this.ExcludeRadioButton.IsChecked;
            }
            else if (this._elementType == ElementType.Column)
            {
                this._settings.Metadata.doesExcludeColumns = (bool)this.ExcludeRadioButton.IsChecked;
            }
            else if (this._elementType == ElementType.View)
            {
                this._settings.Metadata.doesExcludeViews = (bool)this.ExcludeRadioButton.IsChecked;
            }
        }
    }
}
