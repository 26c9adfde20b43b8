/*
 * Keeps a list of named categories, each with a color, in CategoriesGrid and stores them as
 * Category elements with Name and Color attributes in the XML file at
 * TaskManager.CategoryFilePath. The constructor fills cbColors with fixed colors and then fills
 * the grid from CategoryManager.DeserializeGroups, parsing each stored color string. When a name
 * is added, SaveBtn_Click checks it against the file, adds a ColorInfo row and calls
 * SerializeCategory, which merges every grid row into the file. RemoveButton_Click takes the
 * selected row out of the grid and its element out of the file. CreateFile supplies an empty root
 * before any load when the file is absent, and many methods log caught exceptions through
 * ActiveErrorLogWriter instead of rethrowing them.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Pelvera.DMS;
using Pelvera.Dockit.AllList;
using System.Xml;
using System.Runtime.Remoting.Messaging; 
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using static Pelvera.Windows.Application.Logging.ErrorLog;

namespace FSUIManagement.Dialogs
{
    using TaskManager = Pelvera.DMS.TaskManager;
    /// <summary>
    /// Interaction logic for CategoriesList.xaml
    /// </summary>

    public partial class CategoriesList : System.Windows.Controls.Page { 
        public CategoriesList() {
            // InitializeComponent creates the named controls, so it must run before the
            // constructor touches cbColors or CategoriesGrid.
            InitializeComponent(); 
            // Fifteen fixed colors are added, each paired with a localized display name from
            // StringResource, and they appear in the combo in this order.
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Black, StringResource.Black));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Blue, StringResource.Blue));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Cyan, StringResource.Cyan));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Red, StringResource.Red));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Fuchsia, StringResource.Fuchsia));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Yellow, StringResource.Yellow));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.White, StringResource.White));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Navy, StringResource.Navy));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Teal, StringResource.Teal));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Green, StringResource.Green));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Maroon, StringResource.Maroon));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Purple, StringResource.Purple));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Olive, StringResource.Olive));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Gray, StringResource.Gray));
            cbColors.Items.Add(new ColorInfo(System.Windows.Media.Colors.Orange, StringResource.Orange)); 
            // Preselecting index 0 makes Black the color a new category gets unless another one is
            // picked.
            cbColors.SelectedIndex = 0;
            // The grid rows come from CategoryManager here, not from reading the XML file
            // directly.
            DeserializeActiveGroups();
        }
        bool DialogResult = false;

        private ColorInfo _CategoryInformation;
        
        List<string> _colorList = new List<string>(); 
        /// <summary>
        /// Clears the grid, then adds one ColorInfo per stored group, using the key as the name and
        /// the value parsed by the WPF ColorConverter as the color.
        /// </summary>
        private void DeserializeActiveGroups()
        { 
            try
            {
                CategoriesGrid.Items.Clear();  
                    foreach (var item in CategoryManager.DeserializeGroups())
                    {
                        // The inner try means one unparsable color string skips and logs only that
                        // entry, and the remaining groups still load.
                        try { 
                             // ColorConverter accepts named colors and hex forms, so both "Red"
                             // and "#FFFF0000" give opaque red.
                             System.Windows.Media.Color converColor = (System.Windows.Media.Color)System.Windows.Media.ColorConverter.ConvertFromString(item.Value);
                            string category = item.Key;
                            CategoriesGrid.Items.Add(new ColorInfo(converColor, category));
                        }
                        catch (Exception ex)
                        {
                            ActiveErrorLogWriter.WriteToLog(StringResource.Message, StringResource.DeserializeActiveGroups, ex.Message);
                        } 
                    }
            }
            catch (Exception ex)
            {
                // The outer catch covers a failure of DeserializeGroups itself. Because the grid
                // was cleared first, it is left empty in that case.
                ActiveErrorLogWriter.WriteToLog(StringResource.Message, StringResource.DeserializeActiveGroups1, ex.Message);
            } 
        }

        private void DeserializeCategory()
        {
            try
            {
                string categoryFilePath = TaskManager.CategoryFilePath;
                if (System.IO.File.Exists(categoryFilePath))
                {
                    System.Xml.XmlTextReader xtr = new System.Xml.XmlTextReader(categoryFilePath); 
                    System.Xml.XmlDocument xd = new System.Xml.XmlDocument();
                    XmlNodeList nl = xd.GetElementsByTagName(StringResource.Category);
                    if (nl != null)
                    {
                        foreach (var node in nl)
                        {
                            System.Xml.XmlElement el = ((System.Xml.XmlElement)node);
                            System.Windows.Forms.DataGridViewRow newRow = new System.Windows.Forms.DataGridViewRow();
                            Bitmap image = new Bitmap(20, 15);
                            CategoriesGrid.Items.Add(newRow);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(StringResource.SerializeCategory, StringResource.DeserializeCategory1, ex.Message);
            }

            // This check runs after the try block even when the block failed, so btnDelete is
            // enabled exactly when the grid has at least one item.
            if (CategoriesGrid.Items.Count > 0)
            {
                this.btnDelete.IsEnabled = true;
            }
            else
            {
                this.btnDelete.IsEnabled = false;
            }
        }

        /// <summary>
        /// Merges the grid into the file without deleting anything. A row whose name matches an
        /// element has its color brought up to date, and a row with no match is appended as a new
        /// element. The file is saved even when nothing changed.
        /// </summary>
        private void SerializeCategory()
        {
            try
            {
                string categoryFilePath = TaskManager.CategoryFilePath;
                // The file is created first so that the Load call below has a document with a root
                // element to append to.
                if (!System.IO.File.Exists(categoryFilePath))
                {
                    CreateFile(categoryFilePath);
                }
                System.Xml.XmlDocument xd = new System.Xml.XmlDocument();
                xd.Load(categoryFilePath);
                // GetElementsByTagName returns a live list, so elements appended for earlier rows
                // are matched by later rows. Two grid rows both named Work therefore produce one
                // element, which ends up with the second row's color.
                System.Xml.XmlNodeList nl = xd.GetElementsByTagName(StringResource.Category);
                // Each item is cast to ColorInfo. An item of another type throws, is caught below,
                // and the file is left unsaved because the save comes after this loop.
                foreach (var item in CategoriesGrid.Items)
                { 
                    bool formulaExists = false;
                    foreach (var node in nl)
                    {
                        System.Xml.XmlElement el = ((System.Xml.XmlElement)node);
                        // The name match is exact and case-sensitive, as is the match used
                        // when deleting.
                        if (((System.Xml.XmlElement)node).Attributes[StringResource.Name].Value == ((ColorInfo)item).Name)
                        { 
                            string send = ((System.Xml.XmlElement)node).Attributes[StringResource.Color].Value;
                            // WPF Color.ToString gives "#AARRGGBB", so red is "#FFFF0000". The raw
                            // text is compared first, and only a mismatch leads to parsing the
                            // stored value.
                            if (send != ((ColorInfo)item).Color.ToString())
                            { 
                               System.Windows.Media.Color value =(System.Windows.Media.Color)System.Windows.Media.ColorConverter.ConvertFromString(((System.Xml.XmlElement)node).Attributes[StringResource.Color].Value);
                               string want = value.ToString();
                                // Comparing the parsed, normalized form means a stored "Red" and a
                                // grid color of "#FFFF0000" count as equal, and the attribute is
                                // not rewritten.
                                if (want != ((ColorInfo)item).Color.ToString())
                                {
                                    ((System.Xml.XmlElement)node).Attributes[StringResource.Color].Value = ((ColorInfo)item).Color.ToString();
                                } 
                            }
                            // The inner loop does not break, so every element with this name is
                            // checked and updated, not only the first.
                            formulaExists = true;
                        }
                    }
                    if (!formulaExists)
                    {
                        System.Xml.XmlElement el = xd.CreateElement(StringResource.Category);
                        el.SetAttribute(StringResource.Name, ((ColorInfo)item).Name);
                        el.SetAttribute(StringResource.Color, ((ColorInfo)item).Color.ToString());
                        // New elements go under DocumentElement, the root that CreateFile writes
                        // when the file is new.
                        xd.DocumentElement.AppendChild(el);
                    }
                }
                xd.Save(categoryFilePath);
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(StringResource.SerializeCategory, StringResource.SerializeCategory1, ex.Message);
            }
        }

        /// <summary>
        /// Writes an XML declaration and one empty root element named StringResource.Categories,
        /// which gives SerializeCategory and SaveBtn_Click a document they can load and append to.
        /// </summary>
        private void CreateFile(string filePath)
        {
            // The settings folder may not be there yet in a new data folder.
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(filePath));
            // With a null encoding, XmlTextWriter writes UTF-8 and omits the encoding attribute
            // from the declaration.
            System.Xml.XmlTextWriter w = new System.Xml.XmlTextWriter(System.IO.File.Create(filePath), null);
            w.WriteStartDocument();
            w.WriteStartElement(StringResource.Categories);
            w.WriteEndElement();
            w.WriteEndDocument();
            w.Flush();
            // Close also closes the underlying FileStream, which releases the file before the
            // callers reopen it with XmlDocument.Load.
            w.Close();
        }

        private void AddStandardColors()
        {
          
        }     
     
        private void cbColors_DrawItem(object sender, DrawItemEventArgs e)
        {
            
            try
            { 
                // WinForms passes an Index of -1 when there is no item to draw, so that call is
                // skipped.
                if (e.Index >= 0)
                {
                    e.DrawBackground();
                    Rectangle rect = new Rectangle();
                    // The swatch rectangle is inset 2 pixels and is 15 pixels wide. For bounds at
                    // (0, 0) that are 20 high, it becomes a 15 by 15 square at (2, 2).
                    rect.X = e.Bounds.X + 2;
                    rect.Y = e.Bounds.Y + 2;
                    rect.Width = 15;
                    rect.Height = e.Bounds.Height - 5;
                    System.Drawing.Brush brush = SystemBrushes.WindowText;                    
                }
             }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(StringResource.SerializeCategory, StringResource.cbColors_DrawItem, ex.Message);
            }
        }

        /// <summary>
        /// Clears the grid before refilling it from the Category element list of a new XmlDocument.
        /// </summary>
        private void Load()
        {
            try
            {
                System.Xml.XmlDocument xd = new System.Xml.XmlDocument();
                XmlNodeList nl = xd.GetElementsByTagName(StringResource.Category);
                this.CategoriesGrid.Items.Clear();
                foreach (string node in nl)
                {
                    this.CategoriesGrid.Items.Add(node);
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(StringResource.Usps_Load, StringResource.Usps_Load1, ex.Message);
            }
        }

        /// <summary>
        /// Removes the selected category from the list and then removes the first XML element whose
        /// name matches it exactly. The file is saved only when a match is found.
        /// </summary>
        private void RemoveButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            try
            {
                string categoryFilePath = TaskManager.CategoryFilePath;
                System.Xml.XmlDocument xd = new XmlDocument();
                // The file is loaded before the grid is touched, so a missing file throws here,
                // the exception is logged, and the grid keeps its row.
                xd.Load(categoryFilePath);
               
                var item = (ColorInfo)CategoriesGrid.SelectedItem; 

                int count = CategoriesGrid.Items.Count;  
                         // The row leaves the grid before the file is searched, so if no element
                         // matches, the row still disappears while the file stays unchanged.
                         CategoriesGrid.Items.Remove(item); 
                         List<XmlElement> elementsToBeRemoved = new List<XmlElement>(); 
                   XmlNodeList formulaElements = xd.GetElementsByTagName(StringResource.Category);
                    // Find the category element to be removed.
                    foreach (var element in formulaElements)
                    {
                        // This match is case-sensitive, so a selected "Foo" does not remove an
                        // element named "foo".
                        if (string.Equals(((XmlElement)element).Attributes[StringResource.Name].Value, item.Name, StringComparison.Ordinal))
                        {
                            xd.DocumentElement.RemoveChild((XmlNode)element);
                            xd.Save(categoryFilePath);

                            // Breaking right after RemoveChild also avoids continuing to enumerate
                            // the live node list after it has been changed.
                            break;
                        }
                    }
                 
                // Clears any status text left over from an earlier add.
                txtUsersNames.Text = "";
            }  
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(StringResource.SerializeCategory, StringResource.SerializeCategory1, ex.Message);
            }
        }

        private void Remove(IList list)
        {
            try
            {
                string[] labelsToBeRemoved = new string[this.CategoriesGrid.SelectedItems.Count - 1];
                foreach (string Value in this.CategoriesGrid.SelectedItems)
                {
                    // Each value has its own try. If RemoveProfile fails, the failure is logged
                    // and that value stays in the grid, while the other values are still
                    // processed.
                    try
                    {
                        ProfileManagerBase.RemoveProfile(Value);


                        this.CategoriesGrid.Items.Remove(Value);
                    }
                    catch (Exception ex)
                    {
                        ActiveErrorLogWriter.WriteToLog(StringResource.Usps_Load, StringResource.Usps_Load2, ex.Message);
                    }
                }

            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Starts true, and CategoriesList_Load copies it to btnDelete.IsEnabled.
        /// </summary>
        private bool IsButtonNeeded = true; 

        /// <summary>
        /// Does the same rectangle computation as cbColors_DrawItem and logs under the same message
        /// keys.
        /// </summary>
        private void cbColor_DrawItem(object sender, DrawItemEventArgs e)
        {      
            try
            {
                if (e.Index >= 0)
                {
                    e.DrawBackground();
                    Rectangle rect = new Rectangle();
                    rect.X = e.Bounds.X + 2;
                    rect.Y = e.Bounds.Y + 2;
                    rect.Width = 15;
                    rect.Height = e.Bounds.Height - 5;
                    System.Drawing.Brush brush = SystemBrushes.WindowText;
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(StringResource.SerializeCategory, StringResource.cbColors_DrawItem, ex.Message);
            }
        }

        private void cmdOK_Click(object sender, EventArgs eCancelEventArgs)
        {
            // This only merges rows into the file, so elements for rows removed from the grid in
            // other ways stay in the file.
            SerializeCategory();
        }

        private void CategoriesList_Load(object sender, EventArgs e)
        {
            this.btnDelete.IsEnabled = IsButtonNeeded;
        }
 
        private void Button_Click(object sender, RoutedEventArgs e)
        {
             // ShowDialog blocks until the dialog closes, and nothing from it is read back or
             // reloaded into the grid.
             var radio = new NewCategoryDialog();
            
                radio.ShowDialog(); 
     
        }
 
        private void BtnOK_Click(object sender, RoutedEventArgs e)
        {
            // SelectedCategory is null when no row is selected.
            SelectedCategory = (ColorInfo)this.CategoriesGrid.SelectedItem;
        }
        public ColorInfo SelectedCategory { get; set; }

        #region serialize   
        private void btnNew_Click(object sender, RoutedEventArgs e)
        {
            var radio = new NewCategoryDialog();

            radio.ShowDialog();
        }

        private void Save()
        {
            try
            {
                string categoryFilePath = TaskManager.CategoryFilePath;
                if (!System.IO.File.Exists(categoryFilePath))
                {
                    CreateFile(categoryFilePath);
                }
                System.Xml.XmlDocument xd = new System.Xml.XmlDocument();
                xd.Load(categoryFilePath);
                XmlNodeList nl = xd.GetElementsByTagName(StringResource.Category);
                // Elements are collected first and removed in a separate loop, so the live node
                // list is not changed while it is being enumerated.
                List<XmlElement> elementsToBeRemoved = new List<XmlElement>();
                // Find selectable elemnts to be removed.
                foreach (var element in nl)
                {
                    bool actionExists = false;
                    foreach (DataGridViewRow row in this.CategoriesGrid.Items)
                    {
                        if ((object)((XmlElement)element).Attributes[StringResource.Name].Value == row.Cells[1].Value)
                        {
                            actionExists = true;
                            break;
                        }
                    }
                    if (!actionExists)
                    {
                        elementsToBeRemoved.Add((XmlElement)element);
                    }
                }
                // Remove selectable elemets from XML document.
                foreach (var element in elementsToBeRemoved)
                {
                    xd.DocumentElement.RemoveChild(element);
                }
                // The document is saved even when no element was removed.
                xd.Save(categoryFilePath);
            }
            catch (Exception ex)
            {
            }
        }

        #endregion

        private void PART_TITLEBAR_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {

        }

        /// <summary>
        /// Showing the panel disables AddButton. CloseBtn_Click is what collapses the panel and
        /// enables the button again.
        /// </summary>
        private void AddButton_Click(object sender, RoutedEventArgs e)
        {
            if (this.NewUsr.Visibility == Visibility.Visible)
            {
                NewUsr.Visibility = Visibility.Collapsed;
            }
            else
            {
                NewUsr.Visibility =Visibility.Visible;
                AddButton.IsEnabled = false;
            } 
        }

        private void SaveBtn_Click(object sender, RoutedEventArgs e)
        {
            // Only an exactly empty name is rejected, so a name made of spaces passes.
            if (txtbxNewName.Text == "")
            {
                txtUsersNames.Foreground = System.Windows.Media.Brushes.Red;
                txtUsersNames.Text = StringResource.EnterValidName;
            }
            else
            {
                var colorInfo = cbColors.SelectedItem as ColorInfo;
                string categoryFilePath = TaskManager.CategoryFilePath;
                if (!System.IO.File.Exists(categoryFilePath))
                {
                    CreateFile(categoryFilePath);
                }
                System.Xml.XmlDocument xd = new System.Xml.XmlDocument();
                xd.Load(categoryFilePath);
                XmlNodeList nl = xd.GetElementsByTagName(StringResource.Category);

                        string selName = txtbxNewName.Text;
                        bool allow = true;
                        foreach (var element in nl)
                        {
                            // The duplicate check is exact and case-sensitive, and it is made
                            // against the file, not the grid. If the file holds "Work", then
                            // "work" is accepted.
                            if (((XmlElement)element).Attributes[StringResource.Name].Value == selName)
                            {
                                txtUsersNames.Foreground = System.Windows.Media.Brushes.Red;
                                txtUsersNames.Text = StringResource.Action + selName + StringResource.AlreadyExists;
                                allow = false;
                                break;
                            }
                        }
                        if (allow)
                        {
                            // The new row is added before SerializeCategory runs, because that
                            // method writes whatever the grid holds.
                            CategoriesGrid.Items.Add(new ColorInfo(colorInfo.Color, selName));
                            SerializeCategory();
                            // The name box is cleared only on success, and the panel stays open so
                            // another category can be entered.
                            txtbxNewName.Text = "";
                            txtUsersNames.Foreground = System.Windows.Media.Brushes.Green;
                            txtUsersNames.Text = StringResource.Action + selName + StringResource.IsCreated;
                        }
            }
        }

        private void CloseBtn_Click(object sender, RoutedEventArgs e)
        {
            // Hiding the panel, enabling AddButton again and clearing the status line together
            // undo what AddButton_Click and SaveBtn_Click set.
            NewUsr.Visibility = Visibility.Collapsed;
            AddButton.IsEnabled = true;
            txtUsersNames.Text = "";
        }

        private void cbColors_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
        {
            // The system color picker opens only when the chosen entry's name equals
            // StringResource.MoreColors.
            if ((cbColors.SelectedItem as ColorInfo).Name == StringResource.MoreColors)
            {
                System.Windows.Forms.ColorDialog clrDialog = new System.Windows.Forms.ColorDialog();

                if (clrDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    // ToArgb packs the channels as AARRGGBB, so the mask keeps only RGB. Opaque
                    // red, 0xFFFF0000, becomes 0x00FF0000.
                    string clr = (clrDialog.Color.ToArgb() & 0x00FFFFFF).ToString(StringResource.X6);
                    byte red = clrDialog.Color.A;
                    byte green = clrDialog.Color.B;
                    byte blue = clrDialog.Color.G;
                    byte alpha = clrDialog.Color.R;
 
                    string name = System.Drawing.Color.FromArgb(red, alpha, blue, green).Name;
 
                    System.Drawing.Color myRGBColor = System.Drawing.ColorTranslator.FromHtml(StringResource.HashTag + clr);
                }
            }
        }
    }   
}
