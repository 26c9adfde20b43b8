/*
 * Removes the selected rows from DetailsListView when the button is clicked. Each selected row is
 * read as a User and routed by its Group. Rows in the custom-property group are simply taken out
 * of items. For any other row, its Name is first put back into the ExportListView list that
 * matches its group. That list is rebuilt in sorted order through the shared scratch list
 * MoveLefttButtonGeneral, and ExportListViewMatch is then called. After every removal, items is
 * assigned back to DetailsListView and its default view is regrouped on
 * StringTable.GroupPropertyName(). Failures are shown in message boxes instead of being thrown.
 */
using System;
using MVVMSample;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
namespace Pelvera.FSMetaX
{
    public partial class FSMetaXRequiredFileProperties : Page
    {
        /// <summary>
        /// This is the click handler. It works on the ListView's live selection, not a copy, so
        /// what each pass sees depends on items.Remove taking the row out of the list and the
        /// selection together. The grouped view is rebuilt after every removal, not once at the
        /// end. An exception that escapes the inner try, such as a failed cast to User, ends the
        /// remaining passes and is reported once by the outer catch.
        /// </summary>
        private void RemoveCustomPropertyButton_Click(object sender, RoutedEventArgs e)
        {

            // This is the outer guard. An exception caught here stops the whole loop, so rows
            // still selected after the failing one stay in items and stay selected.
            try
            {
                // Count is read once before the loop, so the number of passes equals the number of
                // rows selected at the moment of the click. For example, three selected rows give
                // three passes, even though rows disappear as the loop runs.
                var Count = DetailsListView.SelectedItems.Count;

                // The index i is never used to pick a row. Each pass works on whatever is first in
                // the selection at that moment.
                for (int i = 0; i < Count; i++)
                {
                    // This always reads index 0 of SelectedItems. When the previous pass removed
                    // its row from items and the selection followed, the next selected row has
                    // moved up to index 0. With nothing selected, Count is 0 and this line is
                    // never reached.
                    var selecteditem = DetailsListView.SelectedItems[0];
                    var selectedindex = DetailsListView.SelectedIndex;

                    // This is a direct cast, so a selected entry that is not a User throws
                    // InvalidCastException. That exception is handled by the outer catch rather
                    // than the inner one, which ends the loop.
                    var check = (User)selecteditem;

                    var select = check.Group;

                    // The string == operator compares ordinally and handles null without throwing,
                    // so a null Group falls through to the else branch. Custom-property rows are
                    // never returned to any ExportListView list; they are only removed from items.
                    if (@select == MVVMSample.StringTable.CustomPropertyGroupName())
                    {
                        // SelectedItem is the first item of the current selection, the same
                        // position read into selecteditem above. The as cast yields null instead
                        // of throwing when that item is not a User.
                        User item1 = DetailsListView.SelectedItem as User;

                        // Remove the selection.
                        items.Remove(item1);
                        // Assigning items back to ItemsSource keeps DetailsListView bound to the
                        // same collection after the removal. The default view fetched on the next
                        // line belongs to this source.
                        this.DetailsListView.ItemsSource = items;

                        // GetDefaultView returns the single view that WPF keeps for a source
                        // collection, so grouping set on it is what DetailsListView shows. If the
                        // view is not a CollectionView, the cast throws and the outer catch
                        // reports it.
                        CollectionView collection = (CollectionView)CollectionViewSource.GetDefaultView(DetailsListView.ItemsSource);
                        // Rows are grouped by the User property whose name
                        // StringTable.GroupPropertyName() returns. PropertyGroupDescription reads
                        // that property from each row by name.
                        PropertyGroupDescription groupDescription = new PropertyGroupDescription(MVVMSample.StringTable.GroupPropertyName());
                        // Clearing first leaves exactly one group description on the view. The
                        // default view outlives this handler, so adding without clearing would
                        // stack one more grouping level on every removal, for example three nested
                        // levels after three removals.
                        collection.GroupDescriptions.Clear();
                        // Adding the description makes the view regroup the rows that are still in
                        // items after this removal.
                        collection.GroupDescriptions.Add(groupDescription);


                    }
                    else
                    {
                        // This is the inner guard for rows outside the custom group. A failure
                        // here shows one message, and the loop then goes on to its next pass. If
                        // the failure came before items.Remove, the row stays first in the
                        // selection and the next pass reads it again.
                        try
                        {
                            // The as cast gives null for a non-User entry. The next line then
                            // throws NullReferenceException, which the inner catch below reports.
                            User item1 = DetailsListView.SelectedItem as User;
                            // value is the row's Name. It is the string put back into the
                            // per-group list chosen by the switch.
                            var value = item1.Name;

                            // group decides which list receives value. A null group matches no
                            // case, because a type pattern like case string never matches null. In
                            // that case nothing is restored, but the row is still removed after
                            // the switch.
                            var group = item1.Group;
                            var index = DetailsListView.SelectedIndex;
                            // Each case compares group against one StringTable name in a when
                            // guard. Guards are tested top to bottom and the first true one wins,
                            // so if two StringTable methods returned equal strings, only the
                            // earlier list would get the name. There are 48 cases, so a group near
                            // the end runs up to 48 guard calls before it matches.
                            switch (@group)
                            {


                                // This is the General group. Every case repeats the same steps on
                                // its own list: add value, copy the list into
                                // MoveLefttButtonGeneral, clear the list, sort the scratch copy,
                                // and copy it back in order. For example, if ExportListViewGeneral
                                // holds B and D and value is C, the scratch list sorts B, D, C
                                // into B, C, D and the list is refilled as B, C, D.
                                case string qp when qp == @MVVMSample.StringTable.GeneralGroupName():
                                    // The restored name is appended at the end for now. Its final
                                    // position comes from the sort below, not from this Add.
                                    ExportListViewGeneral.Add(value);


                                    // The scratch list must be empty on entry. Every case clears
                                    // it after use, so during the sort it holds only this list's
                                    // names.
                                    foreach (string title in ExportListViewGeneral)
                                    {
                                        // The foreach takes every current entry, including the
                                        // value just added, so the sort sees the full set.
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    // Clearing before the copy-back is required. Without it, the
                                    // sorted names would be appended after the unsorted ones and
                                    // every name would appear twice.
                                    ExportListViewGeneral.Clear();
                                    // Only the scratch list is sorted. The per-group list gets its
                                    // order solely from the copy-back loop below.
                                    MoveLefttButtonGeneral.Sort();

                                    // The loop variable is named i1 because C# does not allow the
                                    // outer loop's i to be redeclared inside its body. Walking i1
                                    // upward keeps the sorted order as the names are appended.
                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        // Add appends, so position i1 in the scratch list becomes
                                        // position i1 in the rebuilt list.
                                        ExportListViewGeneral.Add(secondValue);
                                    }
                                    // ExportListViewMatch runs only after the list is complete and
                                    // sorted again, so it sees the restored name in its final
                                    // place.
                                    ExportListViewMatch();
                                    // Emptying the scratch list here lets the next pass, or
                                    // another case, start with it empty. Skipping this would carry
                                    // this group's names into another group's rebuild.
                                    MoveLefttButtonGeneral.Clear();

                                    break;
                                // Rows whose group equals StringTable.DocGroupName() send their
                                // name to ExportListViewdoc, which is rebuilt in sorted order
                                // through the scratch list exactly as in the General case.
                                case string qp when qp == @MVVMSample.StringTable.DocGroupName():
                                    ExportListViewdoc.Add(value);
                                    foreach (string title in ExportListViewdoc)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewdoc.Clear();
                                    // If ExportListViewdoc was empty before the click, the scratch
                                    // list holds only the restored name, and sorting it leaves
                                    // that single entry unchanged.
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewdoc.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // This guard runs only after every earlier guard has failed, so
                                // ExportListViewxls receives the name only when neither the
                                // General nor the Doc group name equals the row's group.
                                case string qp when qp == @MVVMSample.StringTable.XlsGroupName():
                                    ExportListViewxls.Add(value);
                                    foreach (string title in ExportListViewxls)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewxls.Clear();
                                    // The sort order here is the default comparison for the
                                    // scratch list's string elements, the same order every other
                                    // case uses.
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewxls.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // XlsxGroupName() is called separately from XlsGroupName(). A
                                // row's group must equal one of them exactly, so a name reaches
                                // ExportListViewxlsx or ExportListViewxls, never both on the same
                                // pass.
                                case string qp when qp == @MVVMSample.StringTable.XlsxGroupName():
                                    ExportListViewxlsx.Add(value);
                                    foreach (string title in ExportListViewxlsx)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    // Emptying ExportListViewxlsx between the two copies means
                                    // each earlier name appears once after the rebuild. For
                                    // example, three names before the click give four afterwards.
                                    ExportListViewxlsx.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewxlsx.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // After this case, ExportListViewppt holds its earlier names plus
                                // value, in the order produced by MoveLefttButtonGeneral.Sort().
                                case string qp when qp == @MVVMSample.StringTable.PptGroupName():
                                    ExportListViewppt.Add(value);
                                    foreach (string title in ExportListViewppt)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    // Between this Clear and the end of the copy-back loop,
                                    // ExportListViewppt is empty or partly refilled. That is why
                                    // ExportListViewMatch is called only afterwards.
                                    ExportListViewppt.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewppt.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // Only ExportListViewpptx changes in this case. Every other
                                // ExportListView list keeps its contents during this pass.
                                case string qp when qp == @MVVMSample.StringTable.PptxGroupName():
                                    ExportListViewpptx.Add(value);
                                    foreach (string title in ExportListViewpptx)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewpptx.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewpptx.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // ExportListViewemf gets the name. For example, if the list holds
                                // Title and Author and value is Comments, the scratch list sorts
                                // to Author, Comments, Title and the list is refilled in that
                                // order.
                                case string qp when qp == @MVVMSample.StringTable.EmfGroupName():
                                    ExportListViewemf.Add(value);
                                    foreach (string title in ExportListViewemf)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewemf.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewemf.Add(secondValue);
                                    }
                                    // ExportListViewMatch is called once per restored name.
                                    // Removing three rows of this group in one click calls it
                                    // three times, each after a full rebuild.
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // Rows whose group equals StringTable.WmfGroupName() go to
                                // ExportListViewwmf through the same add, copy, clear, sort and
                                // copy-back sequence.
                                case string qp when qp == @MVVMSample.StringTable.WmfGroupName():
                                    ExportListViewwmf.Add(value);
                                    foreach (string title in ExportListViewwmf)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewwmf.Clear();
                                    // The scratch list here holds exactly the names of
                                    // ExportListViewwmf, because the previous case that used it
                                    // cleared it before breaking.
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewwmf.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // This is the Ico group. The name returns to ExportListViewico and
                                // the list is re-sorted as a whole, not by inserting value at a
                                // computed position.
                                case string qp when qp == @MVVMSample.StringTable.IcoGroupName():
                                    ExportListViewico.Add(value);
                                    foreach (string title in ExportListViewico)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewico.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewico.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // For the WmaGroupName() match, ExportListViewwma is rebuilt.
                                // Removing two rows of this group in one click runs this case on
                                // two separate passes, each sorting the list again.
                                case string qp when qp == @MVVMSample.StringTable.WmaGroupName():
                                    ExportListViewwma.Add(value);
                                    foreach (string title in ExportListViewwma)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewwma.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewwma.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // The WmvGroupName() guard sends the name to ExportListViewwmv.
                                // The earlier guards have already been evaluated and failed when
                                // this one runs.
                                case string qp when qp == @MVVMSample.StringTable.WmvGroupName():
                                    ExportListViewwmv.Add(value);
                                    foreach (string title in ExportListViewwmv)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    // Clearing ExportListViewwmv here does not lose names, because
                                    // all of them are already held in MoveLefttButtonGeneral.
                                    ExportListViewwmv.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewwmv.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // DocxGroupName() is a separate method from DocGroupName(). Only
                                // an exact ordinal match selects ExportListViewdocx.
                                case string qp when qp == @MVVMSample.StringTable.DocxGroupName():
                                    ExportListViewdocx.Add(value);
                                    foreach (string title in ExportListViewdocx)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewdocx.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewdocx.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // The Mp3GroupName() match restores the name into
                                // ExportListViewmp3. Apart from the list it uses, this case is
                                // identical to the ones before it.
                                case string qp when qp == @MVVMSample.StringTable.Mp3GroupName():
                                    ExportListViewmp3.Add(value);
                                    foreach (string title in ExportListViewmp3)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewmp3.Clear();
                                    // For example, if ExportListViewmp3 held Artist and Album and
                                    // value is Bitrate, the sorted scratch list is Album, Artist,
                                    // Bitrate.
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewmp3.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // The PdfGroupName() match restores into ExportListViewpdf. When
                                // the row's group matches nothing above, this guard is the
                                // fourteenth one evaluated on that pass.
                                case string qp when qp == @MVVMSample.StringTable.PdfGroupName():
                                    ExportListViewpdf.Add(value);
                                    foreach (string title in ExportListViewpdf)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewpdf.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewpdf.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // The JpgGroupName() match restores into ExportListViewjpg. The
                                // shared scratch list is empty again by the time the break is
                                // reached.
                                case string qp when qp == @MVVMSample.StringTable.JpgGroupName():
                                    ExportListViewjpg.Add(value);
                                    foreach (string title in ExportListViewjpg)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewjpg.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewjpg.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // The TifGroupName() match restores into ExportListViewtif, which
                                // is the last case whose guard uses a method ending in GroupName.
                                case string qp when qp == @MVVMSample.StringTable.TifGroupName():
                                    ExportListViewtif.Add(value);
                                    foreach (string title in ExportListViewtif)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewtif.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewtif.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // This guard compares against the value of
                                // StringTable.StringAt1488Len8(), and ExportListViewpng receives
                                // the name on a match. The sequence is the same as in the General
                                // case.
                                case string qp when qp == @MVVMSample.StringTable.StringAt1488Len8():
                                    ExportListViewpng.Add(value);
                                    foreach (string title in ExportListViewpng)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewpng.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewpng.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt1316Len8(), the name goes to
                                // ExportListViewgif, which is then rebuilt sorted.
                                case string qp when qp == @MVVMSample.StringTable.StringAt1316Len8():
                                    ExportListViewgif.Add(value);
                                    foreach (string title in ExportListViewgif)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewgif.Clear();
                                    // At this point the scratch list holds ExportListViewgif's
                                    // earlier names plus value, and the list itself is empty.
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewgif.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt1156Len8(),
                                // ExportListViewbmp gets the name. If the list was empty, it ends
                                // up holding just that one name.
                                case string qp when qp == @MVVMSample.StringTable.StringAt1156Len8():
                                    ExportListViewbmp.Add(value);
                                    foreach (string title in ExportListViewbmp)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewbmp.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewbmp.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt204Len8(), the name is
                                // restored into ExportListVieweml and the list is re-sorted.
                                case string qp when qp == @MVVMSample.StringTable.StringAt204Len8():
                                    ExportListVieweml.Add(value);
                                    foreach (string title in ExportListVieweml)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListVieweml.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListVieweml.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt118Len8(), ExportListViewmsg
                                // receives the name through the same rebuild sequence.
                                case string qp when qp == @MVVMSample.StringTable.StringAt118Len8():
                                    ExportListViewmsg.Add(value);
                                    foreach (string title in ExportListViewmsg)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewmsg.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewmsg.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt5670Len8(), the name goes to
                                // ExportListViewpps. A guard further down calls StringAt5670Len10
                                // separately, and whichever guard matches first wins.
                                case string qp when qp == @MVVMSample.StringTable.StringAt5670Len8():
                                    ExportListViewpps.Add(value);
                                    foreach (string title in ExportListViewpps)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewpps.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewpps.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt15998Len8(),
                                // ExportListViewoft is rebuilt with the name included.
                                case string qp when qp == @MVVMSample.StringTable.StringAt15998Len8():
                                    ExportListViewoft.Add(value);
                                    foreach (string title in ExportListViewoft)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewoft.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewoft.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();

                                    break;

                                // On a match with StringTable.StringAt2012Len8(), the name is
                                // restored into ExportListViewpsd, followed by
                                // ExportListViewMatch.
                                case string qp when qp == @MVVMSample.StringTable.StringAt2012Len8():
                                    ExportListViewpsd.Add(value);
                                    foreach (string title in ExportListViewpsd)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewpsd.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewpsd.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt1934Len6(), ExportListViewai
                                // receives the name and is sorted again.
                                case string qp when qp == @MVVMSample.StringTable.StringAt1934Len6():
                                    ExportListViewai.Add(value);
                                    foreach (string title in ExportListViewai)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewai.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewai.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt5050Len10(), the name goes
                                // back into ExportListViewpotx.
                                case string qp when qp == @MVVMSample.StringTable.StringAt5050Len10():
                                    ExportListViewpotx.Add(value);
                                    foreach (string title in ExportListViewpotx)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewpotx.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewpotx.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt13098Len10(),
                                // ExportListViewdotx is rebuilt. Its length grows by exactly one
                                // on each pass that reaches this case.
                                case string qp when qp == @MVVMSample.StringTable.StringAt13098Len10():
                                    ExportListViewdotx.Add(value);
                                    foreach (string title in ExportListViewdotx)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewdotx.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewdotx.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // StringAt5670Len10 is a different method from the
                                // StringAt5670Len8 used for ExportListViewpps. Each guard calls
                                // its own method, so ExportListViewppsx gets the name only when
                                // this guard is the first to match.
                                case string qp when qp == @MVVMSample.StringTable.StringAt5670Len10():
                                    ExportListViewppsx.Add(value);
                                    foreach (string title in ExportListViewppsx)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewppsx.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewppsx.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt4738Len10(), the name
                                // returns to ExportListViewxltx, which is sorted afresh.
                                case string qp when qp == @MVVMSample.StringTable.StringAt4738Len10():
                                    ExportListViewxltx.Add(value);
                                    foreach (string title in ExportListViewxltx)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewxltx.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewxltx.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();

                                    break;
                                // On a match with StringTable.StringAt126Len8(), ExportListViewpot
                                // receives the name through the shared scratch list.
                                case string qp when qp == @MVVMSample.StringTable.StringAt126Len8():
                                    ExportListViewpot.Add(value);
                                    foreach (string title in ExportListViewpot)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewpot.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewpot.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt3874Len8(), the name goes to
                                // ExportListViewdot. The next case calls StringAt3874Len10, which
                                // is checked only when this guard fails.
                                case string qp when qp == @MVVMSample.StringTable.StringAt3874Len8():
                                    ExportListViewdot.Add(value);
                                    foreach (string title in ExportListViewdot)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewdot.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewdot.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt3874Len10(),
                                // ExportListViewdotm is rebuilt with the name included.
                                case string qp when qp == @MVVMSample.StringTable.StringAt3874Len10():
                                    ExportListViewdotm.Add(value);
                                    foreach (string title in ExportListViewdotm)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewdotm.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewdotm.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();

                                    break;
                                // On a match with StringTable.StringAt4060Len10(), the name is
                                // restored into ExportListViewdocm and then ExportListViewMatch is
                                // called.
                                case string qp when qp == @MVVMSample.StringTable.StringAt4060Len10():
                                    ExportListViewdocm.Add(value);
                                    foreach (string title in ExportListViewdocm)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewdocm.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewdocm.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();

                                    break;
                                // On a match with StringTable.StringAt14470Len10(),
                                // ExportListViewxlsm gets the name in sorted position.
                                case string qp when qp == @MVVMSample.StringTable.StringAt14470Len10():
                                    ExportListViewxlsm.Add(value);
                                    foreach (string title in ExportListViewxlsm)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewxlsm.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewxlsm.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt3594Len10(), the name goes
                                // back to ExportListViewxlsb.
                                case string qp when qp == @MVVMSample.StringTable.StringAt3594Len10():
                                    ExportListViewxlsb.Add(value);
                                    foreach (string title in ExportListViewxlsb)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewxlsb.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewxlsb.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();

                                    break;
                                // On a match with StringTable.StringAt4552Len10(),
                                // ExportListViewxltm is rebuilt. Its other names keep their
                                // relative order after the sort.
                                case string qp when qp == @MVVMSample.StringTable.StringAt4552Len10():
                                    ExportListViewxltm.Add(value);
                                    foreach (string title in ExportListViewxltm)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewxltm.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewxltm.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();

                                    break;
                                // On a match with StringTable.StringAt15874Len8(), the name is
                                // restored into ExportListViewurl.
                                case string qp when qp == @MVVMSample.StringTable.StringAt15874Len8():
                                    ExportListViewurl.Add(value);
                                    foreach (string title in ExportListViewurl)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewurl.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewurl.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt15778Len8(),
                                // ExportListViewmht receives the name and is re-sorted.
                                case string qp when qp == @MVVMSample.StringTable.StringAt15778Len8():
                                    ExportListViewmht.Add(value);
                                    foreach (string title in ExportListViewmht)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewmht.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewmht.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt15458Len8(), the name goes
                                // to ExportListViewzip through the usual five steps.
                                case string qp when qp == @MVVMSample.StringTable.StringAt15458Len8():
                                    ExportListViewzip.Add(value);
                                    foreach (string title in ExportListViewzip)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewzip.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewzip.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();

                                    break;
                                // On a match with StringTable.StringAt15552Len8(),
                                // ExportListViewxps is rebuilt with the name.
                                case string qp when qp == @MVVMSample.StringTable.StringAt15552Len8():
                                    ExportListViewxps.Add(value);
                                    foreach (string title in ExportListViewxps)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewxps.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewxps.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt12408Len8(), the name
                                // returns to ExportListViewodg.
                                case string qp when qp == @MVVMSample.StringTable.StringAt12408Len8():
                                    ExportListViewodg.Add(value);
                                    foreach (string title in ExportListViewodg)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewodg.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewodg.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt3108Len8(),
                                // ExportListViewodt gets the name and is sorted again.
                                case string qp when qp == @MVVMSample.StringTable.StringAt3108Len8():
                                    ExportListViewodt.Add(value);
                                    foreach (string title in ExportListViewodt)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewodt.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewodt.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt12238Len8(), the name is
                                // restored into ExportListViewodp.
                                case string qp when qp == @MVVMSample.StringTable.StringAt12238Len8():
                                    ExportListViewodp.Add(value);
                                    foreach (string title in ExportListViewodp)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewodp.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewodp.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt2874Len8(),
                                // ExportListViewods receives the name through the scratch list.
                                case string qp when qp == @MVVMSample.StringTable.StringAt2874Len8():
                                    ExportListViewods.Add(value);
                                    foreach (string title in ExportListViewods)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewods.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewods.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt5296Len8(), the name goes
                                // back to ExportListViewott.
                                case string qp when qp == @MVVMSample.StringTable.StringAt5296Len8():
                                    ExportListViewott.Add(value);
                                    foreach (string title in ExportListViewott)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewott.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewott.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt2592Len8(),
                                // ExportListViewvsd is rebuilt with the name.
                                case string qp when qp == @MVVMSample.StringTable.StringAt2592Len8():
                                    ExportListViewvsd.Add(value);
                                    foreach (string title in ExportListViewvsd)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewvsd.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewvsd.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // On a match with StringTable.StringAt11196Len8(), the name
                                // returns to ExportListViewvss.
                                case string qp when qp == @MVVMSample.StringTable.StringAt11196Len8():
                                    ExportListViewvss.Add(value);
                                    foreach (string title in ExportListViewvss)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewvss.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewvss.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;
                                // This is the last case: on a match with
                                // StringTable.StringAt1024Len12(), the name goes to
                                // ExportListViewfolder. A group equal to none of the 48 names
                                // skips every case, so only the removal below happens and the name
                                // goes back to no list.
                                case string qp when qp == @MVVMSample.StringTable.StringAt1024Len12():
                                    ExportListViewfolder.Add(value);
                                    foreach (string title in ExportListViewfolder)
                                    {
                                        MoveLefttButtonGeneral.Add(title);
                                    }

                                    ExportListViewfolder.Clear();
                                    MoveLefttButtonGeneral.Sort();

                                    for (int i1 = 0; i1 < MoveLefttButtonGeneral.Count; i1++)
                                    {

                                        var secondValue = MoveLefttButtonGeneral[i1];
                                        ExportListViewfolder.Add(secondValue);
                                    }
                                    ExportListViewMatch();
                                    MoveLefttButtonGeneral.Clear();
                                    break;

                            }
                            // item1 is read again from SelectedItem just before removal. The
                            // switch's own statements do not change the selection.
                            item1 = DetailsListView.SelectedItem as User;

                            // Remove the selection.
                            items.Remove(item1);
                            // Reassigning the same collection keeps DetailsListView bound to items
                            // after the removal.
                            this.DetailsListView.ItemsSource = items;
                            // SecondpageWindow is enabled only while any rows remain. For example,
                            // removing the last of one row leaves Count at 0 and disables it. This
                            // update happens only in this branch, not in the custom-property
                            // branch.
                            if (items.Count != 0)
                            {
                                SecondpageWindow.IsEnabled = true;
                            }
                            else
                            {
                                SecondpageWindow.IsEnabled = false;
                            }
                            // This is the same regrouping as in the custom branch, so both paths
                            // leave the view with exactly one grouping on
                            // StringTable.GroupPropertyName().
                            CollectionView collection = (CollectionView)CollectionViewSource.GetDefaultView(DetailsListView.ItemsSource);
                            PropertyGroupDescription groupDescription = new PropertyGroupDescription(MVVMSample.StringTable.GroupPropertyName());
                            collection.GroupDescriptions.Clear();
                            collection.GroupDescriptions.Add(groupDescription);

                        }


                        catch
                        {
                            // This message is shown for failures in the non-custom branch, such as
                            // a null item1. The loop then continues with its next pass.
                            MessageBox.Show(@MVVMSample.StringTable.StringAt5546Len62());
                        }

                    }



                }
            }
            catch
            {
                // This message is shown for failures outside the inner try, including a failed
                // cast of a selected entry to User or an error in the custom branch. One message
                // appears and no further rows are processed.
                MessageBox.Show(@MVVMSample.StringTable.StringAt2640Len58());
            }
        }
    }
}
