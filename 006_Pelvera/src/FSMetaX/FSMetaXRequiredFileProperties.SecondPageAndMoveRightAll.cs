/*
 * Fills the view model's user list from the names in items, and copies every entry of
 * ExportListView into one of many per-type export collections chosen by the current
 * SelectedComboBox text. SecondpageWindow_Click rebuilds ProjectViewModel.UserList from scratch on
 * each click, adds each distinct Name once, and turns any exception into a message box.
 * MoveRightSelectAll first groups the default view of DetailsListView's source by a property name
 * taken from StringTable. It then walks an if-else chain of string comparisons, and the first
 * match clears its collection, refills it from ExportListView.Items and stores the copied count in
 * its paired Rhs field. Both methods read and write page fields declared elsewhere in this partial
 * class.
 */
using MVVMSample;
using MVVMSample.ViewModel;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace Pelvera.FSMetaX
{
    /// <summary>
    /// Interaction logic for FSMetaXRequiredFileProperties.xaml
    /// </summary>
    public partial class FSMetaXRequiredFileProperties : System.Windows.Controls.Page
    {
        /// <summary>
        /// Handles the second-page click. All work sits inside one try, so a failure at any step
        /// ends the handler early and the user sees a message rather than an unhandled exception.
        /// </summary>
        private void SecondpageWindow_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Namelist gathers every item's Name in the order of items, duplicates included.
                List<string> Namelist = new List<string>();
                foreach (var item in items)
                {
                    string namedata = item.Name;
                    Namelist.Add(namedata);

                }
                // The as cast yields null when DataContext is not a ProjectViewModel, so the next
                // line then throws and the catch below shows the message instead.
                ProjectViewModel ExportDataPreviewList = this.DataContext as ProjectViewModel;
                // Clearing first makes UserList mirror only the current items. Example: a first
                // click with items A, B and a second with B, C leaves B, C; without the clear the
                // list would end as A, B, C, and the duplicate test would keep skipping names left
                // from earlier clicks.
                ExportDataPreviewList.UserList.Clear();
                // Iterates items again, this time testing each Name against what is already in
                // UserList. The test scans the list from the start, so for distinct names the work
                // grows with the square of the count; e.g. 100 distinct names make 0+1+…+99 =
                // 4,950 comparisons.
                foreach (var NameandGroupInfo in items)
                {
                    // The duplicate test is an equality check. A name is skipped only when the
                    // same name was already added. For example, "Anna" and "Ann" are both added,
                    // whichever comes first. Order in items does not decide which distinct names
                    // survive.
                    if (ExportDataPreviewList.UserList.Where(m => m == NameandGroupInfo.Name).FirstOrDefault() == null)
                    {
                        // Names are appended in first-seen order, so items named B, A, B leave
                        // UserList as B, A.
                        ExportDataPreviewList.UserList.Add(NameandGroupInfo.Name);
                    }
                }
            }
            catch
            {
                // Any exception from the steps above lands here. Because UserList was cleared
                // before the loop, it can be left holding only the names added before the failure.
                MessageBox.Show(StringTable.StringAt4160Len54());
            }
        }
        /// <summary>
        /// Moves all entries of ExportListView into the collection for the type chosen in
        /// SelectedComboBox. The grouping steps run on every call, even when no branch below
        /// matches.
        /// </summary>
        public void MoveRightSelectAll()
        {
            // The default view is the one WPF keeps for the ItemsSource object, so the grouping
            // set here applies to every control that shows the same source through its default
            // view. ItemsSource must be set, because the view's members are used directly below.
            var view = (CollectionView)CollectionViewSource.GetDefaultView(DetailsListView.ItemsSource);
            var groupDescription = new PropertyGroupDescription(StringTable.GroupPropertyName());
            // Clear then Add keeps exactly one grouping level. Without the Clear each call would
            // add another description, and two calls would nest every group inside a subgroup with
            // the same key.
            view.GroupDescriptions.Clear();
            view.GroupDescriptions.Add(groupDescription);

            // Each branch compares SelectedComboBox with one StringTable value using ordinal,
            // case-sensitive string equality. The chain stops at the first equal value, and if
            // none is equal no collection or count is touched.
            if (SelectedComboBox == StringTable.SelectAllGeneral())
            {
                // The count is read before copying and Items is not changed in the loop, so the
                // stored number equals the entries added. Example: three entries give
                // ComboboxGeneralRhs = 3, and ExportListViewGeneral then holds those three in list
                // order.
                ComboboxGeneralRhs = ExportListView.Items.Count;

                // Clearing first replaces rather than appends, so choosing select-all twice leaves
                // one copy of each entry, not two.
                ExportListViewGeneral.Clear();
                // The foreach casts each item to string, so an entry of another type throws
                // InvalidCastException here. The method has no catch, and the exception goes to
                // the caller after the target collection was already cleared and possibly partly
                // filled.
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewGeneral.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.SelectAllDoc())
            {
                // Same pattern as the General branch. Each branch owns a separate count field and
                // collection, so filling this one leaves the values stored by other branches in
                // earlier calls as they were.
                ComboboxDocRhs = ExportListView.Items.Count;
                ExportListViewdoc.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewdoc.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.SelectAllXls())
            {
                ComboboxXlsRhs = ExportListView.Items.Count;
                ExportListViewxls.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewxls.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt3288Len8())
            {
                // This branch is reached only after every preceding comparison fails. Moving it
                // within the chain changes nothing unless two StringTable values are equal, in
                // which case only the earlier branch would ever run.
                ComboboxdocxRhs = ExportListView.Items.Count;
                ExportListViewdocx.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewdocx.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.SelectAllXlsx())
            {
                ComboboxxlsxRhs = ExportListView.Items.Count;
                ExportListViewxlsx.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewxlsx.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.SelectAllPpt())
            {
                ComboboxpptRhs = ExportListView.Items.Count;
                ExportListViewppt.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewppt.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.SelectAllPptx())
            {
                ComboboxpptxRhs = ExportListView.Items.Count;
                ExportListViewpptx.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewpptx.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.SelectAllEmf())
            {
                ComboboxemfRhs = ExportListView.Items.Count;
                ExportListViewemf.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewemf.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.SelectAllWmf())
            {
                ComboboxwmfRhs = ExportListView.Items.Count;
                ExportListViewwmf.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewwmf.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.SelectAllIco())
            {
                ComboboxicoRhs = ExportListView.Items.Count;
                ExportListViewico.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewico.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.SelectAllWma())
            {
                ComboboxwmaRhs = ExportListView.Items.Count;
                ExportListViewwma.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewwma.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.SelectAllWmv())
            {
                ComboboxwmvRhs = ExportListView.Items.Count;
                ExportListViewwmv.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewwmv.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.SelectAllMp3())
            {
                Comboboxmp3Rhs = ExportListView.Items.Count;
                ExportListViewmp3.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewmp3.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.SelectAllPdf())
            {
                ComboboxpdfRhs = ExportListView.Items.Count;
                ExportListViewpdf.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewpdf.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.SelectAllJpg())
            {
                ComboboxjpgRhs = ExportListView.Items.Count;
                ExportListViewjpg.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewjpg.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.SelectAllTif())
            {
                ComboboxtifRhs = ExportListView.Items.Count;
                ExportListViewtif.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewtif.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt1488Len8())
            {
                ComboboxpngRhs = ExportListView.Items.Count;
                ExportListViewpng.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewpng.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt1316Len8())
            {
                ComboboxgifRhs = ExportListView.Items.Count;
                ExportListViewgif.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewgif.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt1156Len8())
            {
                ComboboxbmpRhs = ExportListView.Items.Count;
                ExportListViewbmp.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewbmp.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt204Len8())
            {
                ComboboxemlRhs = ExportListView.Items.Count;
                ExportListVieweml.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListVieweml.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt118Len8())
            {
                ComboboxmsgRhs = ExportListView.Items.Count;
                ExportListViewmsg.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewmsg.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt5670Len8())
            {
                ComboboxppsRhs = ExportListView.Items.Count;
                ExportListViewpps.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewpps.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt15998Len8())
            {
                ComboboxoftRhs = ExportListView.Items.Count;
                ExportListViewoft.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewoft.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt2012Len8())
            {
                ComboboxpsdRhs = ExportListView.Items.Count;
                ExportListViewpsd.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewpsd.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt1934Len6())
            {
                ComboboxaiRhs = ExportListView.Items.Count;
                ExportListViewai.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewai.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt5050Len10())
            {
                ComboboxpotxRhs = ExportListView.Items.Count;
                ExportListViewpotx.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewpotx.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt13098Len10())
            {
                ComboboxdotxRhs = ExportListView.Items.Count;
                ExportListViewdotx.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewdotx.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt5670Len10())
            {
                // This test uses StringAt5670Len10, while the pps branch above uses
                // StringAt5670Len8. They are separate calls, and the pps branch is tested first.
                ComboboxppsxRhs = ExportListView.Items.Count;
                ExportListViewppsx.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewppsx.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt4738Len10())
            {
                ComboboxxltxRhs = ExportListView.Items.Count;
                ExportListViewxltx.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewxltx.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt126Len8())
            {
                ComboboxpotRhs = ExportListView.Items.Count;
                ExportListViewpot.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewpot.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt3874Len8())
            {
                ComboboxdotRhs = ExportListView.Items.Count;
                ExportListViewdot.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewdot.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt3874Len10())
            {
                ComboboxdotmRhs = ExportListView.Items.Count;
                ExportListViewdotm.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewdotm.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt4060Len10())
            {
                ComboboxdocmRhs = ExportListView.Items.Count;
                ExportListViewdocm.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewdocm.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt14470Len10())
            {
                ComboboxxlsmRhs = ExportListView.Items.Count;
                ExportListViewxlsm.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewxlsm.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt3594Len10())
            {
                ComboboxxlsbRhs = ExportListView.Items.Count;
                ExportListViewxlsb.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewxlsb.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt4552Len10())
            {
                ComboboxxltmRhs = ExportListView.Items.Count;
                ExportListViewxltm.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewxltm.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt15874Len8())
            {
                ComboboxurlRhs = ExportListView.Items.Count;
                ExportListViewurl.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewurl.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt15778Len8())
            {
                ComboboxmhtRhs = ExportListView.Items.Count;
                ExportListViewmht.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewmht.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt15458Len8())
            {
                ComboboxzipRhs = ExportListView.Items.Count;
                ExportListViewzip.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewzip.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt15552Len8())
            {
                ComboboxxpsRhs = ExportListView.Items.Count;
                ExportListViewxps.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewxps.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt12408Len8())
            {
                ComboboxodgRhs = ExportListView.Items.Count;
                ExportListViewodg.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewodg.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt3108Len8())
            {
                ComboboxodtRhs = ExportListView.Items.Count;
                ExportListViewodt.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewodt.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt12238Len8())
            {
                ComboboxodpRhs = ExportListView.Items.Count;
                ExportListViewodp.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewodp.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt2874Len8())
            {
                ComboboxodsRhs = ExportListView.Items.Count;
                ExportListViewods.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewods.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt5296Len8())
            {
                ComboboxottRhs = ExportListView.Items.Count;
                ExportListViewott.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewott.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt2592Len8())
            {
                ComboboxvsdRhs = ExportListView.Items.Count;
                ExportListViewvsd.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewvsd.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt11196Len8())
            {
                ComboboxvssRhs = ExportListView.Items.Count;
                ExportListViewvss.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewvss.Add(item);
                }
            }
            else if (SelectedComboBox == StringTable.StringAt1024Len12())
            {
                // The folder branch is the last test. When SelectedComboBox matches none of the
                // values, control falls through to the index reset with every collection and count
                // left as before.
                ComboboxfolderRhs = ExportListView.Items.Count;
                ExportListViewfolder.Clear();
                foreach (string item in ExportListView.Items)
                {
                    ExportListViewfolder.Add(item);
                }
            }

            // Runs after any branch, or after none, so the first entry of ExportListView is
            // selected each time this method returns normally.
            ExportListView.SelectedIndex = 0;

        }
    }
}
