/*
 * Shows the saved categories, each a name paired with a color, in a grid, and lets the user add or
 * remove them, keeping an XML file at TaskManager.CategoryFilePath in step. The constructor fills
 * the color picker with fifteen preset colors and then loads the grid from
 * CategoryManager.DeserializeGroups. SaveBtn_Click checks the file for the typed name, adds a
 * ColorInfo to the grid and calls SerializeCategory, which merges every grid entry into the file.
 * RemoveButton_Click loads the file, drops the selected entry from the grid and deletes the first
 * element with that name. CreateFile writes a file holding only an empty root element whenever the
 * file is missing, so the later Load calls have a root to work on.
 */
using FSUIManagement.Dialogs;
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Windows;
using System.Windows.Media;
using Pelvera.Dockit.AllList;
using Pelvera.DMS;
using Pelvera.Windows.Application.Logging;

namespace SPUIManagement.Dialogs
{
    using TaskManager = Pelvera.DMS.TaskManager;
    /// <summary>
    /// Interaction logic for CategoriesListPage.xaml
    /// </summary>
    public partial class CategoriesListPage
    {
        public CategoriesListPage()
        {
            // InitializeComponent has to run first, because it creates cbColors and
            // CategoriesGrid, which the lines below fill.
            InitializeComponent();            
            // Each item pairs a WPF color with a localized display name from the resources. The
            // order here is the order the picker shows.
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Black, Properties.Resources.Black));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Blue, Properties.Resources.Blue));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Cyan, Properties.Resources.Cyan));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Red, Properties.Resources.Red));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Fuchsia, Properties.Resources.Fuchsia));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Yellow, Properties.Resources.Yellow));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.White, Properties.Resources.White));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Navy, Properties.Resources.Navy));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Teal, Properties.Resources.Teal));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Green, Properties.Resources.Green));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Maroon, Properties.Resources.Maroon));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Purple, Properties.Resources.Purple));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Olive, Properties.Resources.Olive));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Gray, Properties.Resources.Gray));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Orange, Properties.Resources.Orange));
            // Index 0 (Black) is preselected, so SaveBtn_Click finds a ColorInfo in SelectedItem
            // even when the user never touches the picker.
            cbColors.SelectedIndex = 0;
            DeserializeActiveGroups();
        }

        bool DialogResult;

        ColorInfo _CategoryInformation;

        List<string> _colorList = new List<string>();

        /// <summary>
        /// CategoriesList_Load reads this flag to set btnDelete. Nothing in this class changes it
        /// from true.
        /// </summary>
        bool IsButtonNeeded = true;

        /// <summary>
        /// Method to deserialize groups.
        /// </summary>
        void DeserializeActiveGroups()
        {
            try
            {
                // Clearing first means a repeat call replaces the grid contents instead of adding
                // to them.
                CategoriesGrid.Items.Clear();
                // The dictionary key is taken as the category name and the value as color text,
                // for example "Blue" or "#FF0000FF".
                Dictionary<string, string> allGroups = CategoryManager.DeserializeGroups();

                foreach (KeyValuePair<string, string> items in allGroups)
                {
                    // This inner try means one color string that ColorConverter cannot parse is
                    // logged and skipped, while the remaining entries still load.
                    try
                    {
                        System.Windows.Media.Color color = (System.Windows.Media.Color)System.Windows.Media.ColorConverter.ConvertFromString(items.Value);
                        string name = items.Key;
                        CategoriesGrid.Items.Add(new ColorInfo(color, name));
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.Error, Properties.Resources.DeserializeActiveGroups, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                // The outer catch covers a failure of DeserializeGroups itself. In that case the
                // grid stays empty, because it was already cleared.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.Error, Properties.Resources.DeserializeActiveGroups1, ex.Message);
            }           
        }

        /// <summary>
        /// Method to deserialize category
        /// </summary>
        void DeserializeCategory()
        {
            try
            {
                string categoryFilePath = TaskManager.CategoryFilePath;

                if (System.IO.File.Exists(categoryFilePath))
                {
                    System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                    System.Xml.XmlNodeList profileList = xmlDocument.GetElementsByTagName(Properties.Resources.Category);

                    if (profileList != null)
                    {
                        foreach (System.Xml.XmlElement element in profileList)
                        {
                            System.Windows.Forms.DataGridViewRow row = new System.Windows.Forms.DataGridViewRow();

                            CategoriesGrid.Items.Add(row);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.Error, Properties.Resources.EventsCreator, ex.Message);
            }

            // btnDelete is enabled only when the grid holds at least one item.
            if (CategoriesGrid.Items.Count > 0)
            {
                btnDelete.IsEnabled = true;
            }
            else
            {
                btnDelete.IsEnabled = false;
            }
        }

        /// <summary>
        /// Merges the grid into the file. It updates the color of names that already exist and
        /// appends names that don't. It never deletes elements, so entries that are in the file but
        /// not in the grid stay.
        /// </summary>
        void SerializeCategory()
        {
            try
            {
                string categoryFilePath = TaskManager.CategoryFilePath;

                // The skeleton file must exist before Load, because elements for new names are
                // appended to its root.
                if (!System.IO.File.Exists(categoryFilePath))
                    CreateFile(categoryFilePath);

                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.Load(categoryFilePath);
                System.Xml.XmlNodeList profileList = xmlDocument.GetElementsByTagName(Properties.Resources.Category);

                // The foreach casts every grid item to ColorInfo. An item of any other type
                // throws, the catch at 166 logs it and nothing is saved in that pass.
                foreach (ColorInfo color in CategoriesGrid.Items)
                {
                    bool flag = false;

                    foreach (System.Xml.XmlElement element in profileList)
                    {
                        if (element.Attributes[Properties.Resources.Name].Value == color.Name)
                        {
                            // The color is compared in two steps, so a color that is stored in
                            // another spelling is not rewritten. For example, stored "Blue"
                            // differs as text from "#FF0000FF", but parsing it gives "#FF0000FF",
                            // so the attribute stays as it is.
                            if (element.Attributes[Properties.Resources.color].Value != color.Color.ToString())
                            {
                                if (System.Windows.Media.ColorConverter.ConvertFromString(element.Attributes[Properties.Resources.color].Value).ToString() != color.Color.ToString())
                                {
                                    element.Attributes[Properties.Resources.color].Value = color.Color.ToString();
                                }
                            }

                            // The loop does not break here, so every element carrying this name is
                            // checked and updated, not only the first.
                            flag = true;
                        }
                    }

                    // No element carries this name, so a new Category element with the name and
                    // the color text is appended under the root.
                    if (flag == false)
                    {
                        System.Xml.XmlElement element = xmlDocument.CreateElement(Properties.Resources.Category);
                        element.SetAttribute(Properties.Resources.Name, color.Name);
                        element.SetAttribute(Properties.Resources.color, color.Color.ToString());
                        xmlDocument.DocumentElement.AppendChild(element);
                    }
                }

                // The file is saved once, after all changes. An exception earlier in the method
                // leaves the file on disk untouched.
                xmlDocument.Save(categoryFilePath);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.Error, Properties.Resources.TriggersCreator, ex.Message);
            }
        }

        /// <summary>
        /// Method to create a new file at the desired file path
        /// </summary>
        /// <param name="filePath"></param>
        private void CreateFile(string filePath)
        {
            // The settings folder may not be there yet in a new data folder.
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(filePath));
            // With a null encoding, XmlTextWriter writes UTF-8 and leaves the encoding attribute
            // out of the declaration.
            System.Xml.XmlTextWriter xmlTextWriter = new System.Xml.XmlTextWriter(System.IO.File.Create(filePath), null);
            xmlTextWriter.WriteStartDocument();
            // The result is a declaration plus one empty root element. The
            // DocumentElement.AppendChild and RemoveChild calls elsewhere depend on this root.
            xmlTextWriter.WriteStartElement(Properties.Resources.Categories);
            xmlTextWriter.WriteEndElement();
            xmlTextWriter.WriteEndDocument();
            xmlTextWriter.Flush();
            // Close also closes the stream from File.Create, which releases the file so that the
            // Load right after CreateFile can open it.
            xmlTextWriter.Close();
        }

        void AddStandardColors()
        {
            
        }

        private void cbColors_DrawItem(object sender, System.Windows.Forms.DrawItemEventArgs e)
        {
            try
            {
                if (e.Index >= 0)
                {
                    e.DrawBackground();

                    System.Drawing.Rectangle r = new System.Drawing.Rectangle();
                    r.X = e.Bounds.X + 2;
                    r.Y = e.Bounds.Y + 2;
                    r.Width = 15;
                    r.Height = e.Bounds.Height - 5;
                }
            }

            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.Error, Properties.Resources.drawItem, ex.Message);
            }
        }

        private void Load()
        {
            try
            {
                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                System.Xml.XmlNodeList groupList = xmlDocument.GetElementsByTagName(Properties.Resources.Category);

                CategoriesGrid.Items.Clear();

                foreach (string groupName in groupList)
                {
                    CategoriesGrid.Items.Add(groupName);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.Error, Properties.Resources.Error, ex.Message);
            }
        }

        private void RemoveButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                string categoryFilePath = TaskManager.CategoryFilePath;

                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                // The file is loaded before the grid is changed. If the load throws, for example
                // because the file is missing, the catch runs and the grid keeps its entry.
                xmlDocument.Load(categoryFilePath);

                ColorInfo categoryInfo = CategoriesGrid.SelectedItem as ColorInfo;

                // The grid entry is removed first. The file changes only if a Category element
                // with the same name is found.
                CategoriesGrid.Items.Remove(categoryInfo);

                // Names are compared exactly, as the add path compares them.
                foreach (System.Xml.XmlElement element in xmlDocument.GetElementsByTagName(Properties.Resources.Category))
                {
                    if (string.Equals(element.Attributes[Properties.Resources.Name].Value, categoryInfo.Name, StringComparison.Ordinal))
                    {                        
                        // Only the first matching element is removed. The break also matters
                        // because GetElementsByTagName returns a live list, which changes when an
                        // element is removed from the document.
                        xmlDocument.DocumentElement.RemoveChild(element);
                        xmlDocument.Save(categoryFilePath);
                        break;
                    }
                }
                // Clears any status message left over from the add panel.
                txtUsersNames.Text = "";
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.Error, Properties.Resources.TriggersCreator, ex.Message);
            }
        }

        private void Remove(System.Collections.IList list)
        {
            try
            {
                foreach (string profileName in CategoriesGrid.SelectedItems)
                {
                    try
                    {
                        ProfileManagerBase.RemoveProfile(profileName);
                        CategoriesGrid.Items.Remove(profileName);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.Error, Properties.Resources.OK8, ex.Message);
                    }
                }
            }
            catch
            {

            }
        }

        private void cbColor_DrawItem(object sender, System.Windows.Forms.DrawItemEventArgs e)
        {
            try
            {
                if (e.Index >= 0)
                {
                    e.DrawBackground();

                    System.Drawing.Rectangle r = new System.Drawing.Rectangle();
                    r.X = e.Bounds.X + 2;
                    r.Y = e.Bounds.Y + 2;
                    r.Width = 15;
                    r.Height = e.Bounds.Height - 5;
                }
            }

            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.Error, Properties.Resources.drawItem, ex.Message);
            }
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            SerializeCategory();
        }

        private void CategoriesList_Load(object sender, EventArgs e)
        {
            // Sets btnDelete from IsButtonNeeded, which stays true here, so the button starts out
            // enabled.
            btnDelete.IsEnabled = IsButtonNeeded;
        }

        private void Button_Click(object sender, RoutedEventArgs e)
        {
            NewCategoryDialog ncobj = new NewCategoryDialog();
            // ShowDialog blocks until the new-category dialog closes. Its result is not read here.
            ncobj.ShowDialog();
        }

       
        private void BtnOK_Click(object sender, RoutedEventArgs e)
        {
            // The direct cast gives null when nothing is selected, and it throws for an item that
            // is not a ColorInfo.
            SelectedCategory = (ColorInfo)CategoriesGrid.SelectedItem;
        }

        /// <summary>
        /// The category the user chose, recorded when OK is clicked, for the code that opened this
        /// page.
        /// </summary>
        public ColorInfo SelectedCategory { get; set; }
        
        private void btnNew_Click(object sender, RoutedEventArgs e)
        {
            NewCategoryDialog ncobj = new NewCategoryDialog();
            // Same modal dialog as Button_Click. Nothing here reloads the grid afterwards.
            ncobj.ShowDialog();
        }


        void Save()
        {
            try
            {
                string categoryFilePath = TaskManager.CategoryFilePath;

                if (!System.IO.File.Exists(categoryFilePath))
                    //Create the file if not exist
                    CreateFile(categoryFilePath);

                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.Load(categoryFilePath);
                System.Xml.XmlNodeList profileList = xmlDocument.GetElementsByTagName(Properties.Resources.Category);

                List<System.Xml.XmlElement> toBeDeleted = new List<System.Xml.XmlElement>();
                //file the profile for deletion
                foreach (System.Xml.XmlElement element in profileList)
                {
                    bool flag = false;
                    foreach (System.Windows.Forms.DataGridViewRow row in CategoriesGrid.Items)
                    {
                        if (element.Attributes[Properties.Resources.Name].Value == row.Cells[1].Value)
                        {
                            flag = true;
                            break;
                        }
                    }

                    if (flag == false)
                    {
                        toBeDeleted.Add(element);
                    }

                }

                //delete it
                foreach (System.Xml.XmlElement element in toBeDeleted)
                {
                    xmlDocument.DocumentElement.RemoveChild(element);
                }

                xmlDocument.Save(categoryFilePath);
            }
            catch (Exception)
            { }
        }

        private void PART_TITLEBAR_MouseLeftButtonDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            
        }

        private void AddButton_Click(object sender, RoutedEventArgs e)
        {
            // Acts as a toggle. Opening the panel disables AddButton, so in practice
            // CloseBtn_Click is what collapses it again and re-enables the button.
            if (NewUsr.Visibility == System.Windows.Visibility.Visible)
            {
                NewUsr.Visibility = System.Windows.Visibility.Collapsed;
            }
            else
            {
                NewUsr.Visibility = System.Windows.Visibility.Visible;
                AddButton.IsEnabled = false;
            }
        }

        private void SaveBtn_Click(object sender, RoutedEventArgs e)
        {
            // Only the exact empty string is rejected, so a name made only of spaces is accepted.
            // There is no try in this method, so an exception from CreateFile or Load is not
            // caught here.
            if (txtbxNewName.Text == "")
            {
                txtUsersNames.Foreground = Brushes.Red;
                txtUsersNames.Text = FSUIManagement.Dialogs.Resource1.PleaseFillTheName;
            }
            else
            {
                ColorInfo colorInfo = cbColors.SelectedItem as ColorInfo;
                string categoryFilePath = TaskManager.CategoryFilePath;

                // Same create-if-missing step as in SerializeCategory, so Load at 422 always has a
                // root element to read.
                if (!System.IO.File.Exists(categoryFilePath))
                    CreateFile(categoryFilePath);

                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.Load(categoryFilePath);
                System.Xml.XmlNodeList profileList = xmlDocument.GetElementsByTagName(Properties.Resources.Category);

                string userName = txtbxNewName.Text;

                bool isExist = false;
                // The duplicate check reads the file, not the grid, and uses case-sensitive ==, so
                // "Work" and "work" count as different names.
                foreach (System.Xml.XmlElement element in profileList)
                {
                    if (element.Attributes[Properties.Resources.Name].Value == userName)
                    {
                        txtUsersNames.Foreground = Brushes.Red;
                        txtUsersNames.Text = FSUIManagement.Dialogs.Resource1.uer + userName + FSUIManagement.Dialogs.Resource1.AlreadyExist;
                        isExist = true;
                        break;
                    }
                }
                if (isExist == false)
                {
                    // The new entry goes into the grid first, because SerializeCategory writes
                    // from the grid. The name is not in the file yet, so SerializeCategory appends
                    // it, and it also updates the colors of any other grid entries.
                    CategoriesGrid.Items.Add(new ColorInfo(colorInfo.Color, userName));
                    SerializeCategory();
                    // The input is cleared only on success. After a duplicate message, the typed
                    // name stays so the user can edit it.
                    txtbxNewName.Text = "";
                    txtUsersNames.Foreground = Brushes.Green;
                    txtUsersNames.Text = FSUIManagement.Dialogs.Resource1.uer + userName + FSUIManagement.Dialogs.Resource1.HasBeenAdded;
                }
            }
        }

        private void CloseBtn_Click(object sender, RoutedEventArgs e)
        {
            // Undoes AddButton_Click's open branch: hides the panel, re-enables AddButton and
            // clears the status text.
            NewUsr.Visibility = System.Windows.Visibility.Collapsed;
            AddButton.IsEnabled = true;
            txtUsersNames.Text = "";
        }
    }
}
