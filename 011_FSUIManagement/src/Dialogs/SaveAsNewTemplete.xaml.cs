/*
 * Collects a new name for saving a mapping template and validates it before closing the dialog.
 * The three-argument constructor stores the current template name and a list of names. The load
 * handler reads that list and seeds the name box from the stored name. When OK is clicked, the
 * entered text goes through a chain of checks; the first failing check shows a warning and leaves
 * the dialog open. Only when every check passes is the trimmed name kept for DestinationName and
 * the dialog closed with a true result.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Pelvera.DMS.Controls;
using Pelvera.Windows.Application.Logging;
using FSUIManagement.NavigatePage;
using System.Windows.Forms;
using Pelvera.DMS;

namespace FSUIManagement.Dialogs
{
    using TaskManager = Pelvera.DMS.TaskManager;
    /// <summary>
    /// Interaction logic for SaveAsNewTemplete.xaml
    /// </summary>
    public partial class SaveAsNewTemplete : Window
    {
        private string _p1;
        private System.Windows.Forms.ComboBox.ObjectCollection _objectCollection;
        private bool _p3;
        /// <summary>
        /// This field hides Window.DialogResult; the OK handler sets base.DialogResult, so the
        /// window closes and ShowDialog returns true.
        /// </summary>
        bool DialogResult;
        private string mappingtemplate = string.Empty;
        bool existsNeeded = false;
        List<string> mappTemplate = null;

        public SaveAsNewTemplete()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Stores the values the load handler reads later; the load handler calls Count on
        /// mappinTemplates, so it needs this constructor with a non-null list.
        /// </summary>
        public SaveAsNewTemplete(string templateName, List<string> mappinTemplates, bool exisitsCheck)
        {
            InitializeComponent();
            this.mappingtemplate = templateName;
            this.existsNeeded = exisitsCheck;
            this.mappTemplate = mappinTemplates;
        }



        private string _destinationName;
        /// <summary>
        /// Stays null until OK passes every check, then holds the trimmed text of the name box.
        /// </summary>
        public string DestinationName
        {
            get { return _destinationName; }
        }

        MappingSettings _columnMappingtemplateManager;

        private void CenterMe()
        {
            int screenWidth = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width;
            int screenHeight = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height;
        }
        /// <summary>
        /// Checks run in a fixed order on the untrimmed text: empty, equal to a default all-list
        /// name, longer than 100 characters, then dot names or an invalid file name. For example, a
        /// 101-character name passes the first two checks and is stopped by the length check.
        /// </summary>
        private void cmdOK_Click(object sender, EventArgs e)
        {
            String destinationName;

            bool success = false;

            destinationName = cboDestination.Text;

            if (destinationName.Length == 0)
            {
                System.Windows.Forms.MessageBox.Show(Pelvera.DMS.Resources.EnterTemplateName_Message, Pelvera.DMS.Resources.SaveAsMappingTemplate_Menu,
                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            else if (string.Equals(destinationName, GraphicalListResource.Lang.DefaultAllListTemplate, StringComparison.InvariantCultureIgnoreCase) ||
                string.Equals(destinationName, GraphicalListResource.Lang.DefaultAllListTemplateArchive, StringComparison.InvariantCultureIgnoreCase))
            {
                DialogResult result = System.Windows.Forms.MessageBox.Show(Pelvera.DMS.Resources.EnterTemplateName_Message, Pelvera.DMS.Resources.SaveAsMappingTemplate_Menu,
                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            else if (destinationName.Length > 100)
            {
                System.Windows.Forms.MessageBox.Show(Pelvera.DMS.Resources.TemplateNameRequire_Message, Pelvera.DMS.Resources.SaveAsMappingTemplate_Menu,
                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            else if (destinationName == ".." || destinationName == "." ||
              destinationName.StartsWith("..") || !TaskManager.IsValidFileName(destinationName))
            {
                System.Windows.Forms.MessageBox.Show(string.Format(Pelvera.DMS.Resources.Invalid_FileName, System.IO.Path.GetInvalidFileNameChars()),
                    Pelvera.DMS.Resources.SaveAsMappingTemplate_Menu, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            else
                success = true;
            if (success)
            {
                try
                {
                    // The length checks above saw the untrimmed text, so " abc " passes as 5
                    // characters but is stored as "abc".
                    _destinationName = cboDestination.Text.Trim();

                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(
                        "Save As of Column Mapping Template",
                        "Failed to copy the column mapping template '{0}'.\r\nError: {1}",
                        DestinationName, ex.Message);
                }
                finally
                {
                    // Runs even if the try block throws after logging, so a name that passed the
                    // checks always ends the dialog with a true result.
                    base.DialogResult = true;
                }
            }
        }

        private void SaveAsNewTemplete_Load(object sender, EventArgs e)
        {
            if (mappTemplate.Count > 0)
            {
                foreach (string temp in mappTemplate)
                {
                }
            }
            // The box starts empty when the stored name equals either default name in any casing;
            // any other name, for example a custom one, is shown for editing.
            cboDestination.Text = (String.Equals(mappingtemplate, GraphicalListResource.Lang.DefaultAllListTemplate, StringComparison.InvariantCultureIgnoreCase) || String.Equals(mappingtemplate, GraphicalListResource.Lang.DefaultAllListTemplateArchive, StringComparison.InvariantCultureIgnoreCase)) ? "" : mappingtemplate;
        }

        private void BtnClose_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }
    }
}
