/*
 * Moves the item selected in ExportListView into the items collection behind DetailsListView,
 * tagged with the group chosen in combobox, then enables SecondpageWindow only while
 * DetailsListView holds entries.
 */
using MVVMSample;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Animation;
using System.Data.SqlClient;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using DocumentFormat.OpenXml.Wordprocessing;



namespace Pelvera.FSMetaX
{
    public partial class FSMetaXRequiredFileProperties : System.Windows.Controls.Page
    {
        private void MoveRightButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                string g;
                string name;
                // With no selection in either control, ToString on the null value throws, so
                // nothing is added or removed and the catch block runs.
                g = combobox.SelectedValue.ToString();
                name = ExportListView.SelectedItem.ToString();

                int no = ExportListView.SelectedIndex;

                items.Add(new User { Group = g, Name = name });
                DetailsListView.ItemsSource = items;
                ExportListView.Items.RemoveAt(no);
                
                MoveRightSelectAll();
                // The count is read after MoveRightSelectAll, so it reflects what DetailsListView
                // holds once that call returns.
                if (DetailsListView.Items.Count != 0)
                {
                    SecondpageWindow.IsEnabled = true;
                }

                else
                {
                    SecondpageWindow.IsEnabled = false;
                }
              
            }
            catch
            {
                // Any failure in the try block, such as a missing selection, disables
                // ExportListView and shows a message box.
                ExportListView.IsEnabled=false;
                System.Windows.MessageBox.Show(StringTable.StringAt6484Len64());
            }
        }

    }
}
