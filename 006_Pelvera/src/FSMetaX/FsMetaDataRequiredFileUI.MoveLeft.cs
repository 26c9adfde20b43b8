/*
 * Takes the rows selected in DetailsListView and files each row's name back into one of many
 * per-group string lists. The list is chosen by comparing the row's group string with keys from
 * StringTable. The selected rows are first copied into a separate list, so the later removals from
 * items and the regrouping of the view do not change which names are processed. For each copied
 * row, the matching list receives the name and is re-sorted through the shared
 * MoveLefttButtonGeneral scratch list, and then ExportListViewMatch is called. After that, an item
 * is removed from items and the view's grouping is rebuilt. Any exception ends the handler, and
 * the changes made so far stay in place.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using MVVMSample;

namespace Pelvera.FSMetaX
{
    public partial class FsMetaDataRequiredFileUI : Page
    {
        /// <summary>
        /// Works in two passes: first it takes a snapshot of the selection, then it walks that
        /// snapshot. The second loop therefore runs once for each row that was selected at the
        /// moment of the click. With nothing selected, both loops run zero times, and the lists,
        /// items and the grouping are all left untouched.
        /// </summary>
        private void MoveLefttButton_Click(object sender, RoutedEventArgs e)
        {
            // All the work sits in one try block, so a failure on any row stops the whole loop.
            // Names already added to their lists and items already removed before the failure stay
            // as they are, and no message is shown.
            try
            {
                // Holds new User objects that carry only Name and Group. They are not references
                // to the rows shown in the list view.
                List<User> userList = new List<User>();

                // Reads SelectedItems by index. Its Count stays fixed during this loop because the
                // loop body only adds to userList.
                for (int i = 0; i < DetailsListView.SelectedItems.Count; i++)
                {
                    // The as cast yields null for a selected item that is not a User. The next
                    // line then throws NullReferenceException, which the catch absorbs, so no row
                    // at all is processed in that case.
                    User user = DetailsListView.SelectedItems[i] as User;
                    string mName = user.Name;
                    string mGroup = user.Group;
                    // Copying the two strings here lets the second loop keep working from the
                    // values seen at click time. This holds even if items.Remove and the
                    // ItemsSource reset further down change what the list view holds or selects.
                    userList.Add(new User { Name = mName, Group = mGroup });
                }

                // Runs one pass per snapshot row, in selection order. Each pass files one name,
                // removes an item and regroups, so with three rows selected the grouping is
                // rebuilt three times.
                for (int j = 0; j < userList.Count; j++)
                {
                    // ToString on a string returns the same text. A null Name or Group throws
                    // here, and the catch then ends the handler with the earlier rows already
                    // filed.
                    string detailsName = userList[j].Name.ToString();
                    string detailsGroup = userList[j].Group.ToString();

                    // The group string is compared with each StringTable key in turn using
                    // ordinal, case-sensitive string equality, and only the first equal key's
                    // branch runs. A group that equals none of the keys adds its name to no list.
                    // The removal and regrouping after the chain still run for that pass.
                    if (detailsGroup == StringTable.GeneralGroupKey())//Generic
                    {
                        // Appends the name at the end, unsorted, and the steps below restore
                        // sorted order. A name that is already present is not detected, so it ends
                        // up listed twice, side by side after the sort.
                        ExportListViewGeneral.Add(detailsName);
                        // Copies the whole list, including the new name, into the shared scratch
                        // list MoveLefttButtonGeneral. The copy must be complete before the Clear
                        // below empties the source; in the reverse order every name would be lost.
                        foreach (string str in ExportListViewGeneral)
                        {
                            MoveLefttButtonGeneral.Add(str);
                        }
                        // Emptying the target list here lets the sorted names be written back
                        // without repeating the old ones.
                        ExportListViewGeneral.Clear();
                        // Sorts the scratch copy with its default ordering. For example, a list
                        // holding b and d that receives c becomes b, d, c. It is then copied to
                        // the scratch list and sorts to b, c, d.
                        MoveLefttButtonGeneral.Sort();
                        // Writes the sorted names back in order. The target list ends up holding
                        // its previous names plus the new one, all in sorted order.
                        for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
                        {
                            ExportListViewGeneral.Add(MoveLefttButtonGeneral[i]);
                        }
                        // ExportListViewMatch runs after the target list is rebuilt and while the
                        // scratch list still holds the sorted copy. It is called once for each
                        // filed name.
                        ExportListViewMatch();
                        // Empties the scratch list for the next pass and for every other branch,
                        // all of which copy into it expecting it to start empty. Without this,
                        // names from one group's list would be carried into the next group's list.
                        MoveLefttButtonGeneral.Clear();
                    }
                    else if (detailsGroup == StringTable.DocGroupKey())//DOC
                    {
                        // ExportListViewdoc goes through the same add, copy, clear, sort and
                        // write-back sequence as the first branch. If the list was empty, it ends
                        // holding just the one new name.
                        ExportListViewdoc.Add(detailsName);
                        foreach (string str in ExportListViewdoc)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.XlsGroupKey())//XLS
                    {
                        // ExportListViewxls receives the name and makes the round trip through the
                        // scratch list. With a and c already present, adding b gives a, b, c.
                        ExportListViewxls.Add(detailsName);
                        foreach (string str in ExportListViewxls)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.XlsxGroupKey())//XLSX
                    {
                        // ExportListViewxlsx is rebuilt in full each time. Adding one name to a
                        // list of n names copies n plus one strings out and the same number back.
                        ExportListViewxlsx.Add(detailsName);
                        foreach (string str in ExportListViewxlsx)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.PptGroupKey())//PPT
                    {
                        // ExportListViewppt follows the same sequence. The scratch list starts
                        // empty here after any finished earlier pass, because every branch clears
                        // it at its end.
                        ExportListViewppt.Add(detailsName);
                        foreach (string str in ExportListViewppt)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.PptxGroupKey())//PPTX
                    {
                        // In ExportListViewpptx, a name already in the list is appended again.
                        // After sorting, the two copies sit next to each other.
                        ExportListViewpptx.Add(detailsName);
                        foreach (string str in ExportListViewpptx)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.EmfGroupKey())//EMF
                    {
                        // Only ExportListViewemf and the scratch list change in this branch; the
                        // other per-group lists are not touched.
                        ExportListViewemf.Add(detailsName);
                        foreach (string str in ExportListViewemf)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.WmfGroupKey())//WMF
                    {
                        // ExportListViewwmf is cleared only after its names are in the scratch
                        // list, so no name is lost between the copy and the write-back.
                        ExportListViewwmf.Add(detailsName);
                        foreach (string str in ExportListViewwmf)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.IcoGroupKey())//ICO
                    {
                        // The write-back into ExportListViewico reads Count on each step. The
                        // scratch list does not change inside that loop, so each sorted name is
                        // copied exactly once.
                        ExportListViewico.Add(detailsName);
                        foreach (string str in ExportListViewico)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.WmaGroupKey())
                    {
                        // ExportListViewwma is reached only when Group equals
                        // StringTable.WmaGroupKey() and none of the earlier keys. It then follows
                        // the common sequence.
                        ExportListViewwma.Add(detailsName);
                        foreach (string str in ExportListViewwma)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.WmvGroupKey())
                    {
                        // Two rows of this group selected together reach ExportListViewwmv in two
                        // separate passes, and the list is sorted again in each pass.
                        ExportListViewwmv.Add(detailsName);
                        foreach (string str in ExportListViewwmv)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.DocxGroupKey())//DOCX
                    {
                        // In ExportListViewdocx, the new name's final position depends only on the
                        // sort, not on where it was appended. For example, z appended to a and m
                        // ends last, while a appended to m and z ends first.
                        ExportListViewdocx.Add(detailsName);
                        foreach (string str in ExportListViewdocx)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.Mp3GroupKey())//MP3
                    {
                        // ExportListViewMatch is reached only after ExportListViewmp3 holds the
                        // sorted result, never while the list is empty in the middle of the
                        // rebuild.
                        ExportListViewmp3.Add(detailsName);
                        foreach (string str in ExportListViewmp3)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.PdfGroupKey())//PDF
                    {
                        // ExportListViewpdf follows the common sequence. A selection of one row of
                        // this group and one row of another group touches this list once and the
                        // other list once.
                        ExportListViewpdf.Add(detailsName);
                        foreach (string str in ExportListViewpdf)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.JpgGroupKey())//JPG
                    {
                        // After the round trip, the count of ExportListViewjpg grows by exactly
                        // one, for example from 4 to 5, duplicates included.
                        ExportListViewjpg.Add(detailsName);
                        foreach (string str in ExportListViewjpg)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.TifGroupKey())//TIFF
                    {
                        // The field ExportListViewtif is never reassigned here; only its contents
                        // are cleared and refilled. Any code holding a reference to it therefore
                        // sees the new contents.
                        ExportListViewtif.Add(detailsName);
                        foreach (string str in ExportListViewtif)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt1488Len8())//PNG
                    {
                        // ExportListViewpng is selected through StringTable.StringAt1488Len8().
                        // Because the comparison is exact, a group that differs only in letter
                        // case or spacing reaches no list.
                        ExportListViewpng.Add(detailsName);
                        foreach (string str in ExportListViewpng)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt1316Len8())//GIF
                    {
                        // ExportListViewgif is selected through StringTable.StringAt1316Len8() and
                        // then rebuilt in sorted order, as in the branches above.
                        ExportListViewgif.Add(detailsName);
                        foreach (string str in ExportListViewgif)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt1156Len8())//BMP
                    {
                        // An empty name string is still appended to ExportListViewbmp, and the
                        // sort places it before every non-empty name.
                        ExportListViewbmp.Add(detailsName);
                        foreach (string str in ExportListViewbmp)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt204Len8())//EML
                    {
                        // ExportListVieweml uses the same scratch list as every other branch. Only
                        // one branch runs per pass, so the scratch list is never asked to hold two
                        // groups at once.
                        ExportListVieweml.Add(detailsName);
                        foreach (string str in ExportListVieweml)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt118Len8())//MSG
                    {
                        // The name is added to ExportListViewmsg whatever its contents. Nothing
                        // here checks it against the other lists, so the same name can sit in
                        // several lists.
                        ExportListViewmsg.Add(detailsName);
                        foreach (string str in ExportListViewmsg)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt5670Len8())//PPS
                    {
                        // ExportListViewpps is selected through StringAt5670Len8(), and
                        // ExportListViewppsx further down through StringAt5670Len10(). Because the
                        // chain stops at the first match, a row goes to at most one of the two.
                        ExportListViewpps.Add(detailsName);
                        foreach (string str in ExportListViewpps)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt15998Len8())//OFT
                    {
                        // In ExportListViewoft, with b, m and x already present, adding c gives b,
                        // m, x, c before the sort and b, c, m, x after it.
                        ExportListViewoft.Add(detailsName);
                        foreach (string str in ExportListViewoft)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt2012Len8())//PSD
                    {
                        // The write-back into ExportListViewpsd starts from an empty list, so the
                        // final order is exactly the scratch list's sorted order.
                        ExportListViewpsd.Add(detailsName);
                        foreach (string str in ExportListViewpsd)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt1934Len6())//AI
                    {
                        // ExportListViewai is selected through StringAt1934Len6() and goes through
                        // the same append, copy, clear, sort and write-back steps.
                        ExportListViewai.Add(detailsName);
                        foreach (string str in ExportListViewai)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt5050Len10())//POTX
                    {
                        // The work per pass for ExportListViewpotx grows with the list's size,
                        // since the whole list is copied out, sorted and copied back for one new
                        // name.
                        ExportListViewpotx.Add(detailsName);
                        foreach (string str in ExportListViewpotx)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt13098Len10())//DOTX
                    {
                        // ExportListViewMatch follows the write-back here too, so when it runs
                        // ExportListViewdotx already holds the new name.
                        ExportListViewdotx.Add(detailsName);
                        foreach (string str in ExportListViewdotx)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt5670Len10())//PPSX
                    {
                        // ExportListViewppsx is reached only when the group matched none of the
                        // earlier keys, including the one that leads to ExportListViewpps.
                        ExportListViewppsx.Add(detailsName);
                        foreach (string str in ExportListViewppsx)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt4738Len10())//XLTX
                    {
                        // If the catch ends the handler in a later pass, the name filed into
                        // ExportListViewxltx here stays in that list.
                        ExportListViewxltx.Add(detailsName);
                        foreach (string str in ExportListViewxltx)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt126Len8())//POT
                    {
                        // The chain stops at the first equal key. ExportListViewpot therefore
                        // receives a row only when none of the keys tested above it equals the
                        // group, including the key for ExportListViewpotx.
                        ExportListViewpot.Add(detailsName);
                        foreach (string str in ExportListViewpot)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt3874Len8())//DOT
                    {
                        // After this pass ExportListViewdot is sorted even if it was unsorted
                        // before, because every existing name is sorted along with the new one.
                        ExportListViewdot.Add(detailsName);
                        foreach (string str in ExportListViewdot)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt3874Len10())//DOTM
                    {
                        // For ExportListViewdotm the steps run in a fixed order: the name is
                        // filed, ExportListViewMatch is called, and then the scratch list is
                        // emptied.
                        ExportListViewdotm.Add(detailsName);
                        foreach (string str in ExportListViewdotm)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt4060Len10())//DOCM
                    {
                        // If ExportListViewdocm was empty before the click, it ends holding only
                        // the filed name.
                        ExportListViewdocm.Add(detailsName);
                        foreach (string str in ExportListViewdocm)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt14470Len10())//XLSM
                    {
                        // Names in ExportListViewxlsm that differ only in letter case are kept as
                        // separate entries. Their relative order comes from the sort's default
                        // comparer.
                        ExportListViewxlsm.Add(detailsName);
                        foreach (string str in ExportListViewxlsm)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt3594Len10())//XLSB
                    {
                        // Two selected rows that carry the same Name and this group are both
                        // appended to ExportListViewxlsb, leaving two entries.
                        ExportListViewxlsb.Add(detailsName);
                        foreach (string str in ExportListViewxlsb)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt4552Len10())//XLTM
                    {
                        // ExportListViewxltm follows the common sequence, and nothing in it reads
                        // the other lists' contents.
                        ExportListViewxltm.Add(detailsName);
                        foreach (string str in ExportListViewxltm)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt15874Len8())//URL
                    {
                        // The name is stored in ExportListViewurl exactly as taken from User.Name,
                        // with nothing added or trimmed.
                        ExportListViewurl.Add(detailsName);
                        foreach (string str in ExportListViewurl)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt15778Len8())//MHT
                    {
                        // The sort is applied to the scratch copy, so ExportListViewmht itself is
                        // never sorted in place; it is only cleared and refilled.
                        ExportListViewmht.Add(detailsName);
                        foreach (string str in ExportListViewmht)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt15458Len8())//ZIP
                    {
                        // ExportListViewzip holding q and r before the pass and receiving p ends
                        // as p, q, r.
                        ExportListViewzip.Add(detailsName);
                        foreach (string str in ExportListViewzip)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt15552Len8())//XPS
                    {
                        // ExportListViewxps follows the common sequence. Its previous order does
                        // not matter, since all its names are sorted again here.
                        ExportListViewxps.Add(detailsName);
                        foreach (string str in ExportListViewxps)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt12408Len8())//ODG
                    {
                        // ExportListViewodg gets the name appended and is re-sorted.
                        // ExportListViewMatch then runs once for this pass.
                        ExportListViewodg.Add(detailsName);
                        foreach (string str in ExportListViewodg)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt3108Len8())//ODT
                    {
                        // ExportListViewodt is matched through StringAt3108Len8(). As in every
                        // branch, the scratch list is empty again before the next pass begins.
                        ExportListViewodt.Add(detailsName);
                        foreach (string str in ExportListViewodt)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt12238Len8())//ODP
                    {
                        // ExportListViewodp with a single name before the pass ends with two
                        // names, in sorted order.
                        ExportListViewodp.Add(detailsName);
                        foreach (string str in ExportListViewodp)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt2874Len8())//ODS
                    {
                        // ExportListViewods goes through the same append, copy, clear, sort and
                        // write-back steps as the branches above.
                        ExportListViewods.Add(detailsName);
                        foreach (string str in ExportListViewods)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt5296Len8())//OTT
                    {
                        // ExportListViewott is reached only if the group matched none of the
                        // earlier keys, and only this list changes in this branch.
                        ExportListViewott.Add(detailsName);
                        foreach (string str in ExportListViewott)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt2592Len8())//VSD
                    {
                        // ExportListViewvsd is rebuilt from the sorted scratch copy. Its count
                        // rises by one whether or not the name was already listed.
                        ExportListViewvsd.Add(detailsName);
                        foreach (string str in ExportListViewvsd)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt11196Len8())//VSS
                    {
                        // ExportListViewvss follows the same sequence. A failure before the Clear
                        // at the end would leave the scratch list still holding this list's names.
                        ExportListViewvss.Add(detailsName);
                        foreach (string str in ExportListViewvss)
                        {
                            MoveLefttButtonGeneral.Add(str);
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
                    else if (detailsGroup == StringTable.StringAt1024Len12())//Folder
                    {
                        // This is the last branch. ExportListViewfolder receives the name by the
                        // same sort round trip, and a group matching no key falls past this point
                        // with no list changed.
                        ExportListViewfolder.Add(detailsName);
                        foreach (string str in ExportListViewfolder)
                        {
                            MoveLefttButtonGeneral.Add(str);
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

                    // Reads DetailsListView.SelectedItem anew on every pass of the outer loop. It
                    // is not taken from userList, whose entries are new User objects that are not
                    // in items. When nothing is selected at that moment, the cast yields null.
                    User removeSelectedItem = DetailsListView.SelectedItem as User;
                    // Removes the object held in removeSelectedItem from items, the collection
                    // that the list view is then given as its source.
                    items.Remove(removeSelectedItem);
                    // Setting ItemsSource comes before fetching the default view, so the grouping
                    // below is applied to the view of the collection now shown.
                    DetailsListView.ItemsSource = items;
                    // GetDefaultView returns the default view for items. The explicit cast to
                    // CollectionView throws InvalidCastException if the view is of another type,
                    // and the catch absorbs it.
                    CollectionView dataView = (CollectionView)CollectionViewSource.GetDefaultView(DetailsListView.ItemsSource);
                    // Groups the view by the property named by StringTable.GroupPropertyName(), so
                    // rows that share that property's value are gathered into one group.
                    PropertyGroupDescription groupDescription = new PropertyGroupDescription(StringTable.GroupPropertyName());
                    // Clearing first keeps exactly one group description. This code runs once per
                    // pass, so adding without clearing would stack another identical grouping
                    // level each time, for example three levels after three rows.
                    dataView.GroupDescriptions.Clear();
                    // Adding the description makes the view regroup, so the list view shows the
                    // remaining rows grouped again after each pass.
                    dataView.GroupDescriptions.Add(groupDescription);
                }
            }
            catch (Exception)
            {
            }
        }
    }
}
