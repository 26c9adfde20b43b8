using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;
using System.Windows.Data;
using Pelvera.Windows.Application.Logging;
using MVVMSample;

namespace Pelvera.FSMetaX
{
    /// <summary>
    /// Interaction logic for FsMetaDataRequiredFileUI.xaml
    /// </summary>
    public partial class FsMetaDataRequiredFileUI : Page
    {
        /// <summary>
        /// Removes every selected property from the export selection. A property in the custom
        /// group is simply dropped. Any other property is first put back, in sorted order, into the
        /// available list for its file type, and then dropped.
        /// </summary>
        private void RemoveCustomPropertyButton_Click(object sender, RoutedEventArgs e)
        {
            // The outer handler logs any failure that escapes the per-item handler below, so a
            // failed removal never leaves this event handler unhandled.
            try
            {
                int count1, ff;
                // The selection count is read once, before anything is removed. Each removal below
                // shrinks SelectedItems, so the loop cannot use the live count as its bound.
                count1 = DetailsListView.SelectedItems.Count;
                for (ff = 0; ff < count1; ff++)
                {
                    object ss1;
                    // The first selected item is always taken rather than the item at position ff.
                    // Removing an item from items also drops it from the selection, so the next
                    // pending item moves to the front. For example, with three items selected,
                    // each pass handles the item that is then first and removes it, until none
                    // remain.
                    ss1 = DetailsListView.SelectedItems[0];
                    int intx;
                    intx = DetailsListView.SelectedIndex;

                    // The cast assumes every row in DetailsListView is a User. Any other row type
                    // throws here, and the outer catch logs it and abandons the remaining items.
                    if (((User)ss1).Group == StringTable.StringAt554Len28())
                    {
                        // A custom property has no available list to return to, so it is only
                        // removed from the export items.
                        User user1 = DetailsListView.SelectedItem as User;
                        items.Remove(user1);
                        // ItemsSource is reassigned and the grouping is rebuilt, so the default
                        // view shows the remaining rows grouped again under the same property.
                        DetailsListView.ItemsSource = items;
                        CollectionView cc1 = (CollectionView)CollectionViewSource.GetDefaultView(DetailsListView.ItemsSource);
                        PropertyGroupDescription pgd1 = new PropertyGroupDescription(StringTable.қ());
                        // The group descriptions are cleared before the single grouping is added,
                        // so repeated removals never stack duplicate groupings on the view.
                        cc1.GroupDescriptions.Clear();
                        cc1.GroupDescriptions.Add(pgd1);
                    }
                    else
                    {
                        // This handler swallows failures for one standard property without logging
                        // them, so the loop can go on to the next selected item.
                        try
                        {
                            User aaa1 = DetailsListView.SelectedItem as User;

                            string name, group;
                            // The name is read before the item is removed, because it is the value
                            // that goes back into the available list.
                            name = aaa1.Name;
                            group = aaa1.Group;

                            int index;
                            index = DetailsListView.SelectedIndex;

                            // Each branch below matches the property's group to one file type. It
                            // adds the name back to that type's available list and then rebuilds
                            // the list in sorted order. A group that matches no branch gets no
                            // list update, but the item is still removed from the export selection
                            // further down.
                            if (group == StringTable.Ң())
                            {
                                // The returned name is appended first so it is included in the
                                // sort. The whole list is then copied into the shared scratch list
                                // MoveLefttButtonGeneral, sorted there with its default ordering,
                                // and copied back in that order.
                                ExportListViewGeneral.Add(name);
                                foreach (string ssg1 in ExportListViewGeneral)
                                {
                                    MoveLefttButtonGeneral.Add(ssg1);
                                }
                                // The target list is emptied before the sorted copy is written
                                // back. Without this, every entry would appear twice.
                                ExportListViewGeneral.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewGeneral.Add(MoveLefttButtonGeneral[i]);
                                }
                                // ExportListViewMatch runs after the target list holds its sorted
                                // contents, so it sees the updated list.
                                ExportListViewMatch();
                                // The shared scratch list is cleared after every use. Each branch
                                // relies on it being empty on entry; otherwise entries from one
                                // file type would leak into the next type's list.
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.ң())
                            {
                                // Same add, sort and copy-back sequence as above, applied to this
                                // group's own available list. Every branch below follows this
                                // pattern with the shared scratch list.
                                ExportListViewdoc.Add(name);
                                foreach (string ssd1 in ExportListViewdoc)
                                {
                                    MoveLefttButtonGeneral.Add(ssd1);
                                }
                                ExportListViewdoc.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewdoc.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.Ү())
                            {
                                ExportListViewxls.Add(name);
                                foreach (string ssx1 in ExportListViewxls)
                                {
                                    MoveLefttButtonGeneral.Add(ssx1);
                                }
                                ExportListViewxls.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewxls.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.ү())
                            {
                                ExportListViewxlsx.Add(name);
                                foreach (string ssxxx1 in ExportListViewxlsx)
                                {
                                    MoveLefttButtonGeneral.Add(ssxxx1);
                                }
                                ExportListViewxlsx.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewxlsx.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.Ұ())
                            {
                                ExportListViewppt.Add(name);
                                foreach (string ssz1 in ExportListViewppt)
                                {
                                    MoveLefttButtonGeneral.Add(ssz1);
                                }
                                ExportListViewppt.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewppt.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.ұ())
                            {
                                ExportListViewpptx.Add(name);
                                foreach (string ssp1 in ExportListViewpptx)
                                {
                                    MoveLefttButtonGeneral.Add(ssp1);
                                }
                                ExportListViewpptx.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewpptx.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.Ҳ())
                            {
                                ExportListViewemf.Add(name);
                                foreach (string ssf1 in ExportListViewemf)
                                {
                                    MoveLefttButtonGeneral.Add(ssf1);
                                }
                                ExportListViewemf.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewemf.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.ҳ())
                            {
                                ExportListViewwmf.Add(name);
                                foreach (string ssfcd1 in ExportListViewwmf)
                                {
                                    MoveLefttButtonGeneral.Add(ssfcd1);
                                }
                                ExportListViewwmf.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewwmf.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.Ҹ())
                            {
                                ExportListViewico.Add(name);
                                foreach (string ssjj1 in ExportListViewico)
                                {
                                    MoveLefttButtonGeneral.Add(ssjj1);
                                }
                                ExportListViewico.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewico.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.ҹ())
                            {
                                ExportListViewwma.Add(name);
                                foreach (string ssvv1 in ExportListViewwma)
                                {
                                    MoveLefttButtonGeneral.Add(ssvv1);
                                }
                                ExportListViewwma.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewwma.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.Һ())
                            {
                                ExportListViewwmv.Add(name);
                                foreach (string ssbb1 in ExportListViewwmv)
                                {
                                    MoveLefttButtonGeneral.Add(ssbb1);
                                }
                                ExportListViewwmv.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewwmv.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.һ())
                            {
                                ExportListViewdocx.Add(name);
                                foreach (string ssvv1 in ExportListViewdocx)
                                {
                                    MoveLefttButtonGeneral.Add(ssvv1);
                                }
                                ExportListViewdocx.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewdocx.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.Ә())
                            {
                                ExportListViewmp3.Add(name);
                                foreach (string ssmm1 in ExportListViewmp3)
                                {
                                    MoveLefttButtonGeneral.Add(ssmm1);
                                }
                                ExportListViewmp3.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewmp3.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.ә())
                            {
                                ExportListViewpdf.Add(name);
                                foreach (string ssnn1 in ExportListViewpdf)
                                {
                                    MoveLefttButtonGeneral.Add(ssnn1);
                                }
                                ExportListViewpdf.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewpdf.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.Ө())
                            {
                                ExportListViewjpg.Add(name);
                                foreach (string sscc1 in ExportListViewjpg)
                                {
                                    MoveLefttButtonGeneral.Add(sscc1);
                                }
                                ExportListViewjpg.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewjpg.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.ө())
                            {
                                ExportListViewtif.Add(name);
                                foreach (string sss1 in ExportListViewtif)
                                {
                                    MoveLefttButtonGeneral.Add(sss1);
                                }
                                ExportListViewtif.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewtif.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt1488Len8())
                            {
                                ExportListViewpng.Add(name);
                                foreach (string sssss1 in ExportListViewpng)
                                {
                                    MoveLefttButtonGeneral.Add(sssss1);
                                }
                                ExportListViewpng.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewpng.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt1316Len8())
                            {
                                ExportListViewgif.Add(name);
                                foreach (string ssqq1 in ExportListViewgif)
                                {
                                    MoveLefttButtonGeneral.Add(ssqq1);
                                }
                                ExportListViewgif.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewgif.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt1156Len8())
                            {
                                ExportListViewbmp.Add(name);
                                foreach (string sswq1 in ExportListViewbmp)
                                {
                                    MoveLefttButtonGeneral.Add(sswq1);
                                }
                                ExportListViewbmp.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewbmp.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt204Len8())
                            {
                                ExportListVieweml.Add(name);
                                foreach (string ssee1 in ExportListVieweml)
                                {
                                    MoveLefttButtonGeneral.Add(ssee1);
                                }
                                ExportListVieweml.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListVieweml.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt118Len8())
                            {
                                ExportListViewmsg.Add(name);
                                foreach (string ssrr1 in ExportListViewmsg)
                                {
                                    MoveLefttButtonGeneral.Add(ssrr1);
                                }
                                ExportListViewmsg.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewmsg.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt5670Len8())
                            {
                                ExportListViewpps.Add(name);
                                foreach (string ssty1 in ExportListViewpps)
                                {
                                    MoveLefttButtonGeneral.Add(ssty1);
                                }
                                ExportListViewpps.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewpps.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt15998Len8())
                            {
                                ExportListViewoft.Add(name);
                                foreach (string ssuu1 in ExportListViewoft)
                                {
                                    MoveLefttButtonGeneral.Add(ssuu1);
                                }
                                ExportListViewoft.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewoft.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt2012Len8())
                            {
                                ExportListViewpsd.Add(name);
                                foreach (string ssii1 in ExportListViewpsd)
                                {
                                    MoveLefttButtonGeneral.Add(ssii1);
                                }
                                ExportListViewpsd.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewpsd.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt1934Len6())
                            {
                                ExportListViewai.Add(name);
                                foreach (string ssoo1 in ExportListViewai)
                                {
                                    MoveLefttButtonGeneral.Add(ssoo1);
                                }
                                ExportListViewai.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewai.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt5050Len10())
                            {
                                ExportListViewpotx.Add(name);
                                foreach (string sspp1 in ExportListViewpotx)
                                {
                                    MoveLefttButtonGeneral.Add(sspp1);
                                }
                                ExportListViewpotx.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewpotx.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt13098Len10())
                            {
                                ExportListViewdotx.Add(name);
                                foreach (string ssaa1 in ExportListViewdotx)
                                {
                                    MoveLefttButtonGeneral.Add(ssaa1);
                                }
                                ExportListViewdotx.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewdotx.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt5670Len10())
                            {
                                ExportListViewppsx.Add(name);
                                foreach (string ssdd1 in ExportListViewppsx)
                                {
                                    MoveLefttButtonGeneral.Add(ssdd1);
                                }
                                ExportListViewppsx.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewppsx.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt4738Len10())
                            {
                                ExportListViewxltx.Add(name);
                                foreach (string ssff1 in ExportListViewxltx)
                                {
                                    MoveLefttButtonGeneral.Add(ssff1);
                                }
                                ExportListViewxltx.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewxltx.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt126Len8())
                            {
                                ExportListViewpot.Add(name);
                                foreach (string ssgg1 in ExportListViewpot)
                                {
                                    MoveLefttButtonGeneral.Add(ssgg1);
                                }
                                ExportListViewpot.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewpot.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt3874Len8())
                            {
                                ExportListViewdot.Add(name);
                                foreach (string ssh1 in ExportListViewdot)
                                {
                                    MoveLefttButtonGeneral.Add(ssh1);
                                }
                                ExportListViewdot.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewdot.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt3874Len10())
                            {
                                ExportListViewdotm.Add(name);
                                foreach (string ssj1 in ExportListViewdotm)
                                {
                                    MoveLefttButtonGeneral.Add(ssj1);
                                }
                                ExportListViewdotm.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewdotm.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt4060Len10())
                            {
                                ExportListViewdocm.Add(name);
                                foreach (string ssk1 in ExportListViewdocm)
                                {
                                    MoveLefttButtonGeneral.Add(ssk1);
                                }
                                ExportListViewdocm.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewdocm.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt14470Len10())
                            {
                                ExportListViewxlsm.Add(name);
                                foreach (string ssl1 in ExportListViewxlsm)
                                {
                                    MoveLefttButtonGeneral.Add(ssl1);
                                }
                                ExportListViewxlsm.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewxlsm.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt3594Len10())
                            {
                                ExportListViewxlsb.Add(name);
                                foreach (string ssz1 in ExportListViewxlsb)
                                {
                                    MoveLefttButtonGeneral.Add(ssz1);
                                }
                                ExportListViewxlsb.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewxlsb.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt4552Len10())
                            {
                                ExportListViewxltm.Add(name);
                                foreach (string ssqw1 in ExportListViewxltm)
                                {
                                    MoveLefttButtonGeneral.Add(ssqw1);
                                }
                                ExportListViewxltm.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewxltm.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt15874Len8())
                            {
                                ExportListViewurl.Add(name);
                                foreach (string ssfd1 in ExportListViewurl)
                                {
                                    MoveLefttButtonGeneral.Add(ssfd1);
                                }
                                ExportListViewurl.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewurl.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt15778Len8())
                            {
                                ExportListViewmht.Add(name);
                                foreach (string sssa1 in ExportListViewmht)
                                {
                                    MoveLefttButtonGeneral.Add(sssa1);
                                }
                                ExportListViewmht.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewmht.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt15458Len8())
                            {
                                ExportListViewzip.Add(name);
                                foreach (string sse1cx in ExportListViewzip)
                                {
                                    MoveLefttButtonGeneral.Add(sse1cx);
                                }
                                ExportListViewzip.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewzip.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt15552Len8())
                            {
                                ExportListViewxps.Add(name);
                                foreach (string sse1c1 in ExportListViewxps)
                                {
                                    MoveLefttButtonGeneral.Add(sse1c1);
                                }
                                ExportListViewxps.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewxps.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt12408Len8())
                            {
                                ExportListViewodg.Add(name);
                                foreach (string sse1c2 in ExportListViewodg)
                                {
                                    MoveLefttButtonGeneral.Add(sse1c2);
                                }
                                ExportListViewodg.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewodg.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt3108Len8())
                            {
                                ExportListViewodt.Add(name);
                                foreach (string sse1c3 in ExportListViewodt)
                                {
                                    MoveLefttButtonGeneral.Add(sse1c3);
                                }
                                ExportListViewodt.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewodt.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt12238Len8())
                            {
                                ExportListViewodp.Add(name);
                                foreach (string sse1c4 in ExportListViewodp)
                                {
                                    MoveLefttButtonGeneral.Add(sse1c4);
                                }
                                ExportListViewodp.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewodp.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt2874Len8())
                            {
                                ExportListViewods.Add(name);
                                foreach (string sse1c5 in ExportListViewods)
                                {
                                    MoveLefttButtonGeneral.Add(sse1c5);
                                }
                                ExportListViewods.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewods.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt5296Len8())
                            {
                                ExportListViewott.Add(name);
                                foreach (string sse1c6 in ExportListViewott)
                                {
                                    MoveLefttButtonGeneral.Add(sse1c6);
                                }
                                ExportListViewott.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewott.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt2592Len8())
                            {
                                ExportListViewvsd.Add(name);
                                foreach (string sse1c7 in ExportListViewvsd)
                                {
                                    MoveLefttButtonGeneral.Add(sse1c7);
                                }
                                ExportListViewvsd.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewvsd.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt11196Len8())
                            {
                                ExportListViewvss.Add(name);
                                foreach (string sse1c8 in ExportListViewvss)
                                {
                                    MoveLefttButtonGeneral.Add(sse1c8);
                                }
                                ExportListViewvss.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewvss.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.StringAt1024Len12())
                            {
                                ExportListViewfolder.Add(name);
                                foreach (string sse1c9 in ExportListViewfolder)
                                {
                                    MoveLefttButtonGeneral.Add(sse1c9);
                                }
                                ExportListViewfolder.Clear();
                                MoveLefttButtonGeneral.Sort();
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewfolder.Add(MoveLefttButtonGeneral[i]);
                                }
                                ExportListViewMatch();
                                MoveLefttButtonGeneral.Clear();
                            }
                            // This runs after whichever branch matched, or after none matched. The
                            // standard property always leaves the export items at this point.
                            User user1 = DetailsListView.SelectedItem as User;
                            items.Remove(user1);
                            DetailsListView.ItemsSource = items;
                            // The next page stays enabled only while at least one property remains
                            // selected for export. The custom-property branch above does not
                            // change this state.
                            if (items.Count != 0)
                            {
                                SecondpageWindow.IsEnabled = true;
                            }
                            else
                            {
                                SecondpageWindow.IsEnabled = false;
                            }
                            // The grouping on the default view is rebuilt after each removal, the
                            // same way as in the custom-property branch.
                            CollectionView cc1 = (CollectionView)CollectionViewSource.GetDefaultView(DetailsListView.ItemsSource);
                            PropertyGroupDescription pgd1 = new PropertyGroupDescription(StringTable.қ());
                            cc1.GroupDescriptions.Clear();
                            cc1.GroupDescriptions.Add(pgd1);

                        }
                        catch (Exception)
                        {
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                // Only the message and stack trace of the failure are logged. The items already
                // removed before the failure stay removed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.StringAt15924Len32(), StringTable.StringAt6068Len40(), ex.Message, ex.StackTrace);
            }
        }
    }
}
