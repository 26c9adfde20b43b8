/*
 * Collects a name and a color for a new category in a modal WPF window. The constructor fills the
 * color combo box with fifteen ColorInfo entries, each a WPF color paired with a resource-string
 * name. It then preselects the first entry. The OK handler runs IsValid, which rejects an empty
 * name, a name already in the _category list and either of two reserved names. Only when all
 * checks pass does it copy the text and the selected ColorInfo into the fields behind CategoryName
 * and NewColor, set the window result to true and close. Callers should read those properties only
 * after ShowDialog returns true.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.UI;
using Pelvera.Windows.Application.UI;

using System.Windows.Media;
using System.Drawing;

namespace FSUIManagement.Dialogs
{
    public partial class NewCategoryDialog : Window
    {
        #region Fields

        /// <summary>
        /// Shadows Window.DialogResult; the OK handler sets base.DialogResult so the result
        /// reaches the caller of ShowDialog.
        /// </summary>
        private bool DialogResult;
        /// <summary>
        /// Existing category names checked by IsValid against the lower-cased input; when null, the
        /// duplicate check is skipped. Contains compares exactly, so an entry stored with capitals
        /// never matches the lowered text.
        /// </summary>
        private List<String> _category;
        /// <summary>
        /// Holds the name accepted by BtnOK_Click, exactly as typed; it is read back through
        /// CategoryName.
        /// </summary>
        private string _categoryName;
        /// <summary>
        /// Holds the combo box entry selected when OK succeeded; it keeps its default until then.
        /// </summary>
        private ColorInfo _color;
        #endregion
        #region NewCategoryDialog Constructors

        List<string> _colorList = new List<string>();
        public NewCategoryDialog()
        {
            InitializeComponent();
            // The order of these Add calls is the order the colors appear in the list, so the
            // selected index depends on it.
            cbNewColor.Items.Add(new ColorInfo(System.Windows.Media.Colors.Black, Pelvera.Dockit.DockitResources.Black));
            cbNewColor.Items.Add(new ColorInfo(System.Windows.Media.Colors.Blue, Pelvera.Dockit.DockitResources.Blue));
            cbNewColor.Items.Add(new ColorInfo(System.Windows.Media.Colors.Cyan, Pelvera.Dockit.DockitResources.Cyan));
            cbNewColor.Items.Add(new ColorInfo(System.Windows.Media.Colors.Red, Pelvera.Dockit.DockitResources.Red));
            cbNewColor.Items.Add(new ColorInfo(System.Windows.Media.Colors.Fuchsia, Pelvera.Dockit.DockitResources.Fuchsia));
            cbNewColor.Items.Add(new ColorInfo(System.Windows.Media.Colors.Yellow, Pelvera.Dockit.DockitResources.Yellow));
            cbNewColor.Items.Add(new ColorInfo(System.Windows.Media.Colors.White, Pelvera.Dockit.DockitResources.White));
            cbNewColor.Items.Add(new ColorInfo(System.Windows.Media.Colors.Navy, Pelvera.Dockit.DockitResources.Navy));
            cbNewColor.Items.Add(new ColorInfo(System.Windows.Media.Colors.Teal, Pelvera.Dockit.DockitResources.Teal));
            cbNewColor.Items.Add(new ColorInfo(System.Windows.Media.Colors.Green, Pelvera.Dockit.DockitResources.Green));
            cbNewColor.Items.Add(new ColorInfo(System.Windows.Media.Colors.Maroon, Pelvera.Dockit.DockitResources.Maroon));
            cbNewColor.Items.Add(new ColorInfo(System.Windows.Media.Colors.Purple, Pelvera.Dockit.DockitResources.Purple));
            cbNewColor.Items.Add(new ColorInfo(System.Windows.Media.Colors.Olive, Pelvera.Dockit.DockitResources.Olive));
            cbNewColor.Items.Add(new ColorInfo(System.Windows.Media.Colors.Gray, Pelvera.Dockit.DockitResources.Gray));
            cbNewColor.Items.Add(new ColorInfo(System.Windows.Media.Colors.Orange, Pelvera.Dockit.DockitResources.Orange));

            // Preselects the first entry (Black), so BtnOK_Click has a ColorInfo to store even if
            // the user never opens the list.
            cbNewColor.SelectedIndex = 0;

        }

    #endregion
        #region Methods

        /// <summary>
        /// Check whether the name of category is valid or not.
        /// </summary>
        /// <returns></returns>
        private bool IsValid()
        {
            // One caption is shared by all three warnings below.
            string caption = Pelvera.Dockit.DockitResources.ErrorMsgBoxCaption;
            // Only the length is tested, with no trimming, so a name of one space passes this
            // check.
            if (txtbxNewName.Text.Length == 0)
            {
                System.Windows.MessageBox.Show(Pelvera.Dockit.DockitResources.CategoryNameEmptyMsg, caption, MessageBoxButton.OK, MessageBoxImage.Warning);

                return false;
            }
            // Example: with "invoices" in the list, typing "Invoices" is lowered to "invoices",
            // matches, and is rejected with the typed text shown between the two message parts.
            if (_category != null && _category.Contains(txtbxNewName.Text.ToLower()))
            {
              

                System.Windows.MessageBox.Show(Pelvera.Dockit.DockitResources.DuplicateCategoryMsg1 + txtbxNewName.Text + Pelvera.Dockit.DockitResources.DuplicateCategoryMsg2, caption, MessageBoxButton.OK, MessageBoxImage.Warning);
                return false;
            }
            // This comparison is case-sensitive against the two reserved resource names, so a
            // different casing passes. Unlike the other failures, this one also empties the text
            // box.
            if (txtbxNewName.Text == Pelvera.Dockit.DockitResources.DepartmentDocuments || txtbxNewName.Text == Pelvera.Dockit.DockitResources.Trash)
            {
                System.Windows.MessageBox.Show(Pelvera.Dockit.DockitResources.ReservedCategory, caption, MessageBoxButton.OK, MessageBoxImage.Warning);
                txtbxNewName.Text = "";
                return false;
            }
            return true;
        }
        private void cbNewColor_DrawItem(object sender, System.Windows.Forms.DrawItemEventArgs e)
        {
            try
            {
                if (e.Index >= 0)
                {
                    cbNewColor.Items.Add(e.Index);
                    e.DrawBackground();
                    Rectangle ident = new Rectangle();
                    ident.X = e.Bounds.X + 2;
                    ident.Y = e.Bounds.Y + 2;
                    ident.Width = 15;
                    ident.Height = e.Bounds.Height - 5;
                    System.Drawing.Brush textBrush = System.Drawing.SystemBrushes.WindowText;
                    
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.DockitResources.CommonLogCategoryName, Pelvera.Dockit.DockitResources.NewCatDlgErrLog, ex.Message);
            }

        }
        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets  new selected color.
        /// </summary>
        public ColorInfo NewColor
        {
            get
            {
                return _color;
            }
            set
            {
                _color = value;
            }
        }
        /// <summary>
        /// Gets or sets  newcatgory name.
        /// </summary>
        public string CategoryName
        {
            get
            {
                return _categoryName;
            }
            set
            {
                _categoryName = value;
            }
        }
        #endregion
        #region Events
        //Event Handler for Exit button.
        private void BtnClose_Click(object sender, RoutedEventArgs e)
        {
            // Closing without setting the result makes ShowDialog return false, so the caller
            // should ignore CategoryName and NewColor.
            this.Close();
        }
        //Event Handler for OK button.
        private void BtnOK_Click(object sender, RoutedEventArgs e)
        {
            // On failure IsValid has already shown its warning, and the dialog stays open with the
            // fields unchanged.
            if (IsValid())
            {
                // The name is stored untrimmed and in its original case, although the duplicate
                // check used the lower-cased form.
                _categoryName = txtbxNewName.Text;
                // Stores the selected entry in the _color field, so NewColor returns it.
                _color = (ColorInfo)cbNewColor.SelectedItem;
                // The result is set before Close, so it is in place when ShowDialog returns to the
                // caller.
                base.DialogResult = true;
                this.Close();
            }
        }
        //Event Handler for Cancel button.
        private void BtnCancel_Click(object sender, RoutedEventArgs e)
        {
            // Cancel behaves like Close: no result is set and nothing is stored.
            this.Close();
        }
        //Event fired when the object change take place.
        private void cbNewColor_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                if (cbNewColor.SelectedItem != null)
                {
                    string selectedColor = cbNewColor.SelectedItem.ToString();
                    System.Windows.Forms.ColorDialog coloeritem = new System.Windows.Forms.ColorDialog();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.DockitResources.CommonLogCategoryName, Pelvera.Dockit.DockitResources.CatSelectionChangeErrLog, ex.Message);
            }

        }
        #endregion

    }

}
