/*
 * Removes the entries selected in DetailsListView from the items collection, one pass per entry
 * selected when the click happens. For an entry whose Group equals StringTable.StringAt554Len28(),
 * the code only removes it and regroups the view. For any other entry, the code first finds the
 * export list whose StringTable value equals the Group and merges the entry's Name into it in
 * sorted order. MoveLefttButtonGeneral serves as a scratch list for that merge, and
 * ExportListViewMatch is called after it. In that second path, the code then removes the entry,
 * regroups the view and sets SecondpageWindow.IsEnabled from the remaining count. Failures in the
 * second path are dropped without a log entry, and any other failure is written through ErrorLog.
 */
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
        /// Runs once per click and works on the selection as it stands at that moment. Each pass of
        /// the loop removes one User from items, and the path it takes depends on that User's
        /// Group. Nothing is returned. The results are the changed items collection, the changed
        /// export lists, the regrouped view and, on the second path, SecondpageWindow.IsEnabled.
        /// </summary>
        private void RemoveCustomPropertyButton_Click(object sender, RoutedEventArgs e)
        {
            // Anything thrown outside the inner try ends the whole loop here and is written to
            // ErrorLog, for example the cast of the first selected entry to User. Entries already
            // removed in earlier passes stay removed.
            try
            {
                int count1, ff;
                // The count is read once before the loop, so the number of passes is fixed at the
                // selection size at click time, e.g. three selected rows give three passes. This
                // holds even though removals in the loop body can change SelectedItems while it
                // runs.
                count1 = DetailsListView.SelectedItems.Count;
                for (ff = 0; ff < count1; ff++)
                {
                    object selectedEntry;
                    // Each pass reads the first entry of SelectedItems rather than entry ff.
                    // Because the body removes entries, what sits at position 0 on the next pass
                    // depends on how the ListView updates its selection after items changes. If
                    // the selection is empty by then, this indexer throws and the outer catch ends
                    // the loop.
                    selectedEntry = DetailsListView.SelectedItems[0];
                    int intx;
                    intx = DetailsListView.SelectedIndex;

                    // The direct cast means a selected object that is not a User throws
                    // InvalidCastException, which the outer handler catches. The == on strings
                    // compares content ordinally and case-sensitively. An entry whose Group equals
                    // StringTable.StringAt554Len28() is only removed and regrouped: its Name goes
                    // back to no export list and SecondpageWindow is left as it was.
                    if (((User)selectedEntry).Group == StringTable.StringAt554Len28())
                    {
                        // The User here comes from SelectedItem, while the test above used
                        // SelectedItems[0]. The as cast yields null instead of throwing when the
                        // item is not a User.
                        User user1 = DetailsListView.SelectedItem as User;
                        items.Remove(user1);
                        // Assigning the same items collection again keeps DetailsListView bound to
                        // it, so the default view fetched next is the one for this source.
                        DetailsListView.ItemsSource = items;
                        // CollectionViewSource.GetDefaultView returns the view WPF keeps for the
                        // source collection, so grouping set on it shows in DetailsListView. The
                        // cast to CollectionView throws if the returned view is of another type,
                        // and the outer catch would log that.
                        CollectionView cc1 = (CollectionView)CollectionViewSource.GetDefaultView(DetailsListView.ItemsSource);
                        // Groups entries by the property whose name StringTable.қ() returns; a
                        // fresh description is built on every pass.
                        PropertyGroupDescription pgd1 = new PropertyGroupDescription(StringTable.қ());
                        // Clearing before adding keeps a single grouping level. Adding without
                        // clearing would nest one more level of groups on each removal.
                        cc1.GroupDescriptions.Clear();
                        cc1.GroupDescriptions.Add(pgd1);
                    }
                    else
                    {
                        // Failures in this path are caught and dropped with no log entry, and the
                        // for loop moves on to the next pass. For example, when SelectedItem is
                        // null, reading selectedUser.Name throws NullReferenceException and that
                        // pass removes nothing.
                        try
                        {
                            User selectedUser = DetailsListView.SelectedItem as User;

                            string name, group;
                            // Name is the value handed back to an export list, and Group picks
                            // which list. Both are copied out before the removal below, so the
                            // branches work on these values rather than on the live selection.
                            name = selectedUser.Name;
                            group = selectedUser.Group;

                            int index;
                            index = DetailsListView.SelectedIndex;

                            if (group == StringTable.Ң())
                            {
                                // Each branch below follows the same steps for its own list:
                                // append name, copy the whole list into the scratch list
                                // MoveLefttButtonGeneral, empty the list, sort the copy and copy
                                // it back. The list thus ends sorted with the name included.
                                // Example: ExportListViewGeneral holds B and D and name is C.
                                // After the append it is B, D, C, the scratch copy sorts to B, C,
                                // D, and the list is refilled as B, C, D.
                                ExportListViewGeneral.Add(name);
                                // The scratch list is shared by every branch and must start empty
                                // for the merge to hold only this list's entries; each branch
                                // empties it again at its end.
                                foreach (string propertyName in ExportListViewGeneral)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
                                }
                                // Emptying the list before refilling it keeps every entry from
                                // appearing twice, once from before and once from the sorted copy.
                                ExportListViewGeneral.Clear();
                                // Sorting the copy rather than the list lets the list be rebuilt
                                // in order from index 0. The code does not check whether the name
                                // is already present, so a repeated name ends up twice, side by
                                // side after the sort.
                                MoveLefttButtonGeneral.Sort();
                                // Copies back by index in sorted order; the scratch list holds the
                                // old list size plus one entry.
                                for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                                {
                                    ExportListViewGeneral.Add(MoveLefttButtonGeneral[i]);
                                }
                                // ExportListViewMatch runs after the list is back in sorted order
                                // and before the scratch list is emptied, so at that moment both
                                // hold the same sorted entries. It runs once per removed entry,
                                // e.g. three times for three selected rows in this group.
                                ExportListViewMatch();
                                // Emptying the scratch list here lets the next branch or the next
                                // pass start from an empty buffer.
                                MoveLefttButtonGeneral.Clear();
                            }
                            else if (group == StringTable.ң())
                            {
                                // A Group equal to StringTable.ң() merges the name into
                                // ExportListViewdoc by the same append, copy, sort and refill
                                // steps.
                                ExportListViewdoc.Add(name);
                                foreach (string propertyName in ExportListViewdoc)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // For StringTable.Ү() the target is ExportListViewxls. The if-else
                                // chain stops at the first matching value, so once this branch
                                // runs, the later branches are not tested.
                                ExportListViewxls.Add(name);
                                foreach (string propertyName in ExportListViewxls)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // StringTable.ү() routes the name into ExportListViewxlsx, sorted
                                // through the same shared scratch list.
                                ExportListViewxlsx.Add(name);
                                foreach (string propertyName in ExportListViewxlsx)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // ExportListViewppt takes the name when Group equals
                                // StringTable.Ұ(). After the refill, ExportListViewMatch is called
                                // and the scratch list emptied, as in each branch.
                                ExportListViewppt.Add(name);
                                foreach (string propertyName in ExportListViewppt)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // StringTable.ұ() selects ExportListViewpptx. Each branch names
                                // its own list in three places: the append, the foreach source and
                                // the refill. A new branch must change all three together.
                                ExportListViewpptx.Add(name);
                                foreach (string propertyName in ExportListViewpptx)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // A Group equal to StringTable.Ҳ() returns the name to
                                // ExportListViewemf in sorted position.
                                ExportListViewemf.Add(name);
                                foreach (string propertyName in ExportListViewemf)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // ExportListViewwmf is the target for StringTable.ҳ(). A null
                                // Group compares unequal to every non-null value, so such an entry
                                // passes every branch without a match and is only removed.
                                ExportListViewwmf.Add(name);
                                foreach (string propertyName in ExportListViewwmf)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // StringTable.Ҹ() maps to ExportListViewico; the rebuilt list
                                // keeps the entries it had plus the returned name.
                                ExportListViewico.Add(name);
                                foreach (string propertyName in ExportListViewico)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // For StringTable.ҹ() the name goes into ExportListViewwma.
                                // Example: a list of one entry becomes two after the merge, and
                                // the scratch list holds both until it is cleared.
                                ExportListViewwma.Add(name);
                                foreach (string propertyName in ExportListViewwma)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // ExportListViewwmv receives the name when Group equals
                                // StringTable.Һ().
                                ExportListViewwmv.Add(name);
                                foreach (string propertyName in ExportListViewwmv)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // StringTable.һ() picks ExportListViewdocx. Group values are
                                // compared one after another down the chain, so an entry matching
                                // a late branch has first been tested against every earlier value.
                                ExportListViewdocx.Add(name);
                                foreach (string propertyName in ExportListViewdocx)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // StringTable.Ә() selects ExportListViewmp3 for the merge.
                                ExportListViewmp3.Add(name);
                                foreach (string propertyName in ExportListViewmp3)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // ExportListViewpdf is refilled in sorted order when Group equals
                                // StringTable.ә().
                                ExportListViewpdf.Add(name);
                                foreach (string propertyName in ExportListViewpdf)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // For StringTable.Ө() the name returns to ExportListViewjpg; only
                                // this list and the scratch list change in this branch.
                                ExportListViewjpg.Add(name);
                                foreach (string propertyName in ExportListViewjpg)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // StringTable.ө() maps to ExportListViewtif.
                                ExportListViewtif.Add(name);
                                foreach (string propertyName in ExportListViewtif)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // From here on, the tests use the StringAt accessors.
                                // StringTable.StringAt1488Len8() routes the name to
                                // ExportListViewpng.
                                ExportListViewpng.Add(name);
                                foreach (string propertyName in ExportListViewpng)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // ExportListViewgif is the target list for
                                // StringTable.StringAt1316Len8().
                                ExportListViewgif.Add(name);
                                foreach (string propertyName in ExportListViewgif)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // StringTable.StringAt1156Len8() selects ExportListViewbmp, and
                                // the same scratch list serves this merge.
                                ExportListViewbmp.Add(name);
                                foreach (string propertyName in ExportListViewbmp)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // For StringTable.StringAt204Len8() the name goes into
                                // ExportListVieweml in sorted order.
                                ExportListVieweml.Add(name);
                                foreach (string propertyName in ExportListVieweml)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // ExportListViewmsg takes the name when Group equals
                                // StringTable.StringAt118Len8().
                                ExportListViewmsg.Add(name);
                                foreach (string propertyName in ExportListViewmsg)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // StringTable.StringAt5670Len8() maps to ExportListViewpps. A
                                // different accessor, StringAt5670Len10, selects
                                // ExportListViewppsx further down, and the two are compared
                                // separately.
                                ExportListViewpps.Add(name);
                                foreach (string propertyName in ExportListViewpps)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // ExportListViewoft receives the name for
                                // StringTable.StringAt15998Len8().
                                ExportListViewoft.Add(name);
                                foreach (string propertyName in ExportListViewoft)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // StringTable.StringAt2012Len8() picks ExportListViewpsd.
                                ExportListViewpsd.Add(name);
                                foreach (string propertyName in ExportListViewpsd)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // ExportListViewai is the target for
                                // StringTable.StringAt1934Len6(); only the list differs from the
                                // other branches.
                                ExportListViewai.Add(name);
                                foreach (string propertyName in ExportListViewai)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // StringTable.StringAt5050Len10() routes the name to
                                // ExportListViewpotx.
                                ExportListViewpotx.Add(name);
                                foreach (string propertyName in ExportListViewpotx)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // For StringTable.StringAt13098Len10() the name goes back into
                                // ExportListViewdotx.
                                ExportListViewdotx.Add(name);
                                foreach (string propertyName in ExportListViewdotx)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // ExportListViewppsx receives the name when Group equals
                                // StringTable.StringAt5670Len10().
                                ExportListViewppsx.Add(name);
                                foreach (string propertyName in ExportListViewppsx)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // StringTable.StringAt4738Len10() selects ExportListViewxltx.
                                ExportListViewxltx.Add(name);
                                foreach (string propertyName in ExportListViewxltx)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // ExportListViewpot is rebuilt with the name for
                                // StringTable.StringAt126Len8().
                                ExportListViewpot.Add(name);
                                foreach (string propertyName in ExportListViewpot)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // StringTable.StringAt3874Len8() maps to ExportListViewdot, while
                                // StringAt3874Len10 in the next branch maps to ExportListViewdotm.
                                ExportListViewdot.Add(name);
                                foreach (string propertyName in ExportListViewdot)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // For StringTable.StringAt3874Len10() the target is
                                // ExportListViewdotm.
                                ExportListViewdotm.Add(name);
                                foreach (string propertyName in ExportListViewdotm)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // ExportListViewdocm takes the name when Group equals
                                // StringTable.StringAt4060Len10().
                                ExportListViewdocm.Add(name);
                                foreach (string propertyName in ExportListViewdocm)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // StringTable.StringAt14470Len10() routes the name to
                                // ExportListViewxlsm.
                                ExportListViewxlsm.Add(name);
                                foreach (string propertyName in ExportListViewxlsm)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // ExportListViewxlsb is the list for
                                // StringTable.StringAt3594Len10().
                                ExportListViewxlsb.Add(name);
                                foreach (string propertyName in ExportListViewxlsb)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // StringTable.StringAt4552Len10() selects ExportListViewxltm.
                                ExportListViewxltm.Add(name);
                                foreach (string propertyName in ExportListViewxltm)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // For StringTable.StringAt15874Len8() the name returns to
                                // ExportListViewurl.
                                ExportListViewurl.Add(name);
                                foreach (string propertyName in ExportListViewurl)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // ExportListViewmht receives the name for
                                // StringTable.StringAt15778Len8().
                                ExportListViewmht.Add(name);
                                foreach (string propertyName in ExportListViewmht)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // StringTable.StringAt15458Len8() maps to ExportListViewzip.
                                ExportListViewzip.Add(name);
                                foreach (string propertyName in ExportListViewzip)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // ExportListViewxps is refilled in order for
                                // StringTable.StringAt15552Len8().
                                ExportListViewxps.Add(name);
                                foreach (string propertyName in ExportListViewxps)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // StringTable.StringAt12408Len8() picks ExportListViewodg.
                                ExportListViewodg.Add(name);
                                foreach (string propertyName in ExportListViewodg)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // For StringTable.StringAt3108Len8() the target list is
                                // ExportListViewodt.
                                ExportListViewodt.Add(name);
                                foreach (string propertyName in ExportListViewodt)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // ExportListViewodp takes the name when Group equals
                                // StringTable.StringAt12238Len8().
                                ExportListViewodp.Add(name);
                                foreach (string propertyName in ExportListViewodp)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // StringTable.StringAt2874Len8() routes the name into
                                // ExportListViewods.
                                ExportListViewods.Add(name);
                                foreach (string propertyName in ExportListViewods)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // ExportListViewott is the target for
                                // StringTable.StringAt5296Len8().
                                ExportListViewott.Add(name);
                                foreach (string propertyName in ExportListViewott)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // StringTable.StringAt2592Len8() selects ExportListViewvsd.
                                ExportListViewvsd.Add(name);
                                foreach (string propertyName in ExportListViewvsd)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // For StringTable.StringAt11196Len8() the name goes into
                                // ExportListViewvss.
                                ExportListViewvss.Add(name);
                                foreach (string propertyName in ExportListViewvss)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                                // Last of the 48 list branches: StringTable.StringAt1024Len12()
                                // maps to ExportListViewfolder. A Group matching none of the
                                // values checked above reaches the removal below without its name
                                // going to any list.
                                ExportListViewfolder.Add(name);
                                foreach (string propertyName in ExportListViewfolder)
                                {
                                    MoveLefttButtonGeneral.Add(propertyName);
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
                            // Runs after whichever branch matched, or after none, so the entry is
                            // removed from items on every pass that gets this far. The User is
                            // read from SelectedItem again rather than reusing selectedUser; if
                            // items does not contain it, Remove leaves the collection unchanged.
                            User user1 = DetailsListView.SelectedItem as User;
                            items.Remove(user1);
                            DetailsListView.ItemsSource = items;
                            // The enabled state follows the remaining count: one or more entries
                            // in items keep SecondpageWindow enabled, and zero disables it.
                            // Example: removing the last two entries over two passes leaves it
                            // enabled after the first pass and disabled after the second.
                            if (items.Count != 0)
                            {
                                SecondpageWindow.IsEnabled = true;
                            }
                            else
                            {
                                SecondpageWindow.IsEnabled = false;
                            }
                            // These regrouping steps match those of the first path, so both paths
                            // leave DetailsListView grouped by the same property after a removal.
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
                // Writes two fixed StringTable values along with the exception message and stack
                // trace. The method then returns normally, so the caller sees no exception.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.StringAt15924Len32(), StringTable.StringAt6068Len40(), ex.Message, ex.StackTrace);
            }
        }
    }
}
