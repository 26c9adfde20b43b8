/*
 * Fills the export list view with a sorted set of entries chosen by the current value of combobox,
 * and also copies that set into a side collection kept for each choice. ComboboxContinue stores
 * the selected value in SelectedComboBox and compares it, in order, with a chain of StringTable
 * values. The matching branch clears ExportListView.Items and then checks its own pair of Lhs/Rhs
 * fields. When the pair is equal, the branch builds a string array from StringTable calls, sorts
 * it, writes the array's Count()+1 into the Lhs field, and adds every entry to both the view and
 * its side collection; otherwise it calls ExportListViewMatch. A value that matches no branch
 * shows a message box, and every path then sets SelectedIndex to 0.
 */
namespace Pelvera.FSMetaX
{
    using System;
    using MVVMSample;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;
    
    /// <summary>
    /// Interaction logic for FsMetaDataRequiredFileUI.xaml
    /// </summary>
    public partial class FsMetaDataRequiredFileUI : System.Windows.Controls.Page
    {
        /// <summary>
        /// Reads combobox and changes ExportListView directly, so it has to run on the thread that
        /// owns the page's WPF controls. It returns nothing and works only through fields of this
        /// partial class. One call enters at most one branch, so it changes at most one Lhs field
        /// and one side collection, and it never touches the gate fields of other choices.
        /// </summary>
        public void ComboboxContinue()
        {

            // combobox.SelectedValue must not be null at this point, because calling ToString on a
            // null reference throws NullReferenceException before any branch runs. The text goes
            // into the SelectedComboBox field rather than a local, so it stays readable by other
            // members of the class after this call returns. Every comparison below reads this
            // stored copy, not the control.
            SelectedComboBox = combobox.SelectedValue.ToString();
            // Branches are tested from top to bottom with the string == operator, which compares
            // ordinally and is case-sensitive, so the stored text must equal a StringTable value
            // exactly. The first equal value wins, and the branches after it are not tested. If
            // two StringTable methods returned the same text, only the earlier branch could ever
            // run.
            if (SelectedComboBox == MVVMSample.StringTable.GeneralKey())
            {

                // Items is cleared before the gate is checked, so both the build path and the
                // ExportListViewMatch path start from an empty view. Entries left over from an
                // earlier selection therefore never mix with the entries for this one.
                ExportListView.Items.Clear();
                // Gate for the General branch: the array is built only while ComboboxGeneralLhs
                // equals ComboboxGeneralRhs. The assignment after the sort overwrites the Lhs
                // side, so a later selection of the same value normally takes the else path
                // instead of building the list again.
                if (ComboboxGeneralLhs == ComboboxGeneralRhs)
                {
                    // Eight entries, each returned by a StringTable call. The order in which they
                    // are written has no effect on the result, because the array is sorted right
                    // after it is built.
                    var General = new[] { MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt13480Len14(), MVVMSample.StringTable.StringAt13126Len28(),
                        MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt616Len16(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt7988Len10() };

                    // Array.Sort on a string array uses the default comparer, which orders strings
                    // by the current culture, so the order can differ between machines with
                    // different culture settings. The sort runs before both copies below, so the
                    // view and ExportListViewGeneral receive the entries in the same order.
                    System.Array.Sort(General);
                    // Count() on an array gives its Length, so this stores 8 + 1 = 9. With the Lhs
                    // field now 9, the equality test above fails on the next call unless
                    // ComboboxGeneralRhs also holds 9, and later calls then go to
                    // ExportListViewMatch.
                    ComboboxGeneralLhs = General.Count() + 1;

                    // Walks the sorted array once, from index 0 to Length - 1, and adds each entry
                    // to two targets in the same order.
                    for (int d = 0; d < General.Length; d++)
                    {
                        // Adds straight to the view's Items collection. Because Items was emptied
                        // above, the view ends up holding exactly these eight entries, in sorted
                        // order.
                        ExportListView.Items.Add(General[d]);
                        // ExportListViewGeneral is not cleared in this method, so these entries
                        // are added to whatever it already holds. The gate above is what keeps
                        // this copy from running on every General selection.
                        ExportListViewGeneral.Add(General[d]);
                    }
                }

                else
                {
                    // The view was cleared just above, so on this path everything it shows comes
                    // from ExportListViewMatch. No entry from the General array is added here, and
                    // neither the gate fields nor ExportListViewGeneral are changed.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.DocKey())
            {
                // Runs when the selection equals DocKey(). The view is emptied before the gate
                // test, as in the General branch, so the earlier list disappears even when the
                // gate is closed.
                ExportListView.Items.Clear();
                // ComboboxDocLhs and ComboboxDocRhs form a gate of their own, separate from the
                // General pair, so filling one choice does not close the gate for any other
                // choice.
                if (ComboboxDocLhs == ComboboxDocRhs)
                {
                    // Twenty-five entries. The Docx, Dotx, Dot, Dotm and Docm branches build their
                    // arrays from the same twenty-five StringTable calls in the same order, so all
                    // six choices produce identical sorted lists.
                    var Doc = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(),
                        MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt4036Len24(), MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt10012Len18(), MVVMSample.StringTable.StringAt11172Len24(),
                        MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt3508Len28(), MVVMSample.StringTable.StringAt1326Len18(), MVVMSample.StringTable.StringAt960Len28(), MVVMSample.StringTable.StringAt7628Len48(),
                        MVVMSample.StringTable.StringAt2910Len32(), MVVMSample.StringTable.StringAt6344Len16(), MVVMSample.StringTable.StringAt6130Len30(), MVVMSample.StringTable.StringAt2358Len18(), MVVMSample.StringTable.StringAt5226Len14(),
                        MVVMSample.StringTable.StringAt13108Len18(), MVVMSample.StringTable.StringAt12824Len16(), MVVMSample.StringTable.StringAt4112Len14(), MVVMSample.StringTable.StringAt12344Len28(), MVVMSample.StringTable.StringAt6830Len18() };
                    // Sorts in place. The array is a new local on each call, so sorting it has no
                    // effect on any other branch or on an earlier call's data.
                    System.Array.Sort(Doc);
                    // Stores 25 + 1 = 26 in ComboboxDocLhs. This closes the Doc gate unless
                    // ComboboxDocRhs is 26, and it leaves the gates of the other five branches
                    // that share this list untouched.
                    ComboboxDocLhs = Doc.Count() + 1;

                    // Same copy into two targets as in the General branch, with d going from 0 to
                    // 24.
                    for (int d = 0; d < Doc.Length; d++)
                    {
                        // The view receives the 25 sorted entries. Sorting happened first, so the
                        // first item added is the one that SelectedIndex = 0 selects at the end.
                        ExportListView.Items.Add(Doc[d]);
                        // ExportListViewdoc receives the same 25 entries in the same order as the
                        // view, which keeps the two aligned by position after a fresh build.
                        ExportListViewdoc.Add(Doc[d]);
                    }
                }

                else
                {
                    // Gate closed: the cleared view is handed to ExportListViewMatch, and the Doc
                    // array is never built on this path.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.XlsKey())
            {

                // Xls branch, selected when the text equals XlsKey(); the view is emptied first,
                // like every matched branch.
                ExportListView.Items.Clear();
                // Each choice has its own pair of fields. An earlier Xlsx fill changes
                // ComboboxxlsxLhs, not ComboboxXlsLhs, so it has no effect on this test.
                if (ComboboxXlsLhs == ComboboxXlsRhs)
                {
                    // Sixteen entries. The first fifteen are the same calls that make up the whole
                    // pps and ppsx arrays, and the sixteenth, StringAt6130Len30, is the one extra.
                    // The Xlsx, Xltx, Xlsm, Xlsb and Xltm branches use the same sixteen calls.
                    var Xls = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(),
                        MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt4036Len24(), MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt10012Len18(), MVVMSample.StringTable.StringAt11172Len24(),
                        MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt3508Len28(), MVVMSample.StringTable.StringAt2910Len32(), MVVMSample.StringTable.StringAt6344Len16(), MVVMSample.StringTable.StringAt12824Len16(),
                        MVVMSample.StringTable.StringAt6130Len30() };
                    // After the sort, the position of StringAt6130Len30 depends on its text, not
                    // on its place at the end of the array literal.
                    System.Array.Sort(Xls);
                    // Stores 16 + 1 = 17 in ComboboxXlsLhs.
                    ComboboxXlsLhs = Xls.Count() + 1;

                    // Loop bound is Xls.Length, so all 16 sorted entries are copied.
                    for (int d = 0; d < Xls.Length; d++)
                    {
                        ExportListView.Items.Add(Xls[d]);
                        // ExportListViewxls is the Xls side collection; it is filled only while
                        // the Xls gate is open.
                        ExportListViewxls.Add(Xls[d]);
                    }
                }

                else
                {
                    // With the gate closed, ExportListViewMatch decides what the freshly emptied
                    // view shows for Xls.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.XlsxKey())
            {
                // Xlsx branch, matched by XlsxKey(). The view is emptied whether or not the list
                // is rebuilt.
                ExportListView.Items.Clear();
                // Tests ComboboxxlsxLhs against ComboboxxlsxRhs. The lowercase spelling of these
                // field names differs from the Xls pair, and they are separate fields.
                if (ComboboxxlsxLhs == ComboboxxlsxRhs)
                {
                    // The same sixteen calls as the Xls array, so a fresh build gives the same
                    // sorted list for both choices.
                    var Xlsx = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(),
                        MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt4036Len24(), MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt10012Len18(), MVVMSample.StringTable.StringAt11172Len24(),
                        MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt3508Len28(), MVVMSample.StringTable.StringAt2910Len32(), MVVMSample.StringTable.StringAt6344Len16(), MVVMSample.StringTable.StringAt12824Len16(),
                        MVVMSample.StringTable.StringAt6130Len30() };

                    // Culture-sensitive sort, as for the other arrays, so Xls and Xlsx come out in
                    // the same order on the same machine.
                    System.Array.Sort(Xlsx);
                    // 16 + 1 = 17 goes into ComboboxxlsxLhs, which closes the Xlsx gate on later
                    // calls unless ComboboxxlsxRhs is 17.
                    ComboboxxlsxLhs = Xlsx.Count() + 1;

                    for (int d = 0; d < Xlsx.Length; d++)
                    {
                        // The view gets all 16 entries in sorted order.
                        ExportListView.Items.Add(Xlsx[d]);
                        // ExportListViewxlsx collects the same entries as the view.
                        ExportListViewxlsx.Add(Xlsx[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch refills the view, and the Xlsx array is
                    // skipped.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.PptKey())
            {

                // Ppt branch, matched by PptKey(). The view is cleared before the gate is read.
                ExportListView.Items.Clear();
                // The Ppt pair is separate from the Pptx, Potx and Pot pairs, even though those
                // branches build the same list.
                if (ComboboxpptLhs == ComboboxpptRhs)
                {
                    // Eighteen entries: the fifteen calls that make up pps, followed by
                    // StringAt2992Len20, StringAt2604Len36 and StringAt11078Len38. The Pptx, Potx
                    // and Pot branches use the same eighteen calls.
                    var Ppt = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(),
                        MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt4036Len24(), MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt10012Len18(), MVVMSample.StringTable.StringAt11172Len24(),
                        MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt3508Len28(), MVVMSample.StringTable.StringAt2910Len32(), MVVMSample.StringTable.StringAt6344Len16(), MVVMSample.StringTable.StringAt12824Len16(),
                        MVVMSample.StringTable.StringAt2992Len20(), MVVMSample.StringTable.StringAt2604Len36(), MVVMSample.StringTable.StringAt11078Len38() };
                    // Sorting puts the three extra entries among the other fifteen according to
                    // their text.
                    System.Array.Sort(Ppt);
                    // Stores 18 + 1 = 19 in ComboboxpptLhs.
                    ComboboxpptLhs = Ppt.Count() + 1;

                    // Index d runs from 0 to 17.
                    for (int d = 0; d < Ppt.Length; d++)
                    {
                        ExportListView.Items.Add(Ppt[d]);
                        // ExportListViewppt gets the same 18 entries as the view, in the same
                        // order.
                        ExportListViewppt.Add(Ppt[d]);
                    }
                }
                else
                {
                    // Closed gate: the Ppt array is not built, and ExportListViewMatch fills the
                    // cleared view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.PptxKey())
            {
                // Pptx branch, matched by PptxKey(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on ComboboxpptxLhs and ComboboxpptxRhs, which are independent of the Ppt
                // pair.
                if (ComboboxpptxLhs == ComboboxpptxRhs)
                {
                    // The same eighteen calls as the Ppt array.
                    var Pptx = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(),
                        MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt4036Len24(), MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt10012Len18(), MVVMSample.StringTable.StringAt11172Len24(),
                        MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt3508Len28(), MVVMSample.StringTable.StringAt2910Len32(), MVVMSample.StringTable.StringAt6344Len16(), MVVMSample.StringTable.StringAt12824Len16(),
                        MVVMSample.StringTable.StringAt2992Len20(), MVVMSample.StringTable.StringAt2604Len36(), MVVMSample.StringTable.StringAt11078Len38() };
                    // In-place culture-sensitive sort of the local array.
                    System.Array.Sort(Pptx);
                    // 18 + 1 = 19 into ComboboxpptxLhs.
                    ComboboxpptxLhs = Pptx.Count() + 1;

                    for (int d = 0; d < Pptx.Length; d++)
                    {
                        // Adds to the view in sorted order; the first entry becomes the selected
                        // item at the end of the method.
                        ExportListView.Items.Add(Pptx[d]);
                        // ExportListViewpptx receives the same sorted entries.
                        ExportListViewpptx.Add(Pptx[d]);
                    }
                }
                else
                {
                    // Closed gate, so ExportListViewMatch refills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.EmfKey())
            {
                // Emf branch, matched by EmfKey(); the view is cleared first.
                ExportListView.Items.Clear();
                // The Emf pair of fields decides whether the Emf array is built.
                if (ComboboxemfLhs == ComboboxemfRhs)
                {
                    // Seven entries. The Wmf, Ico and Bmp branches use the same seven calls. The
                    // gif array shares the first four and StringAt15124Len20 and
                    // StringAt14480Len20, but replaces StringAt15508Len22 with StringAt3308Len16
                    // and StringAt9662Len20.
                    var Emf = new[] { MVVMSample.StringTable.StringAt178Len10(), MVVMSample.StringTable.StringAt1164Len12(), MVVMSample.StringTable.StringAt878Len40(),
                        MVVMSample.StringTable.StringAt32Len36(), MVVMSample.StringTable.StringAt15508Len22(), MVVMSample.StringTable.StringAt15124Len20(),
                        MVVMSample.StringTable.StringAt14480Len20() };

                    // Sorts the seven entries with the current culture's string ordering.
                    System.Array.Sort(Emf);
                    // Stores 7 + 1 = 8 in ComboboxemfLhs.
                    ComboboxemfLhs = Emf.Count() + 1;

                    // d runs from 0 to 6.
                    for (int d = 0; d < Emf.Length; d++)
                    {
                        ExportListView.Items.Add(Emf[d]);
                        // ExportListViewemf gets the same seven entries.
                        ExportListViewemf.Add(Emf[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view for Emf.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.WmfKey())
            {

                // Wmf branch, matched by WmfKey(); the view is emptied first.
                ExportListView.Items.Clear();
                // The Wmf pair is separate from the Emf pair even though both branches build the
                // same list.
                if (ComboboxwmfLhs == ComboboxwmfRhs)
                {
                    // The same seven calls as the Emf array, in the same order.
                    var Wmf = new[] { MVVMSample.StringTable.StringAt178Len10(), MVVMSample.StringTable.StringAt1164Len12(), MVVMSample.StringTable.StringAt878Len40(),
                        MVVMSample.StringTable.StringAt32Len36(), MVVMSample.StringTable.StringAt15508Len22(), MVVMSample.StringTable.StringAt15124Len20(),
                        MVVMSample.StringTable.StringAt14480Len20() };

                    // Sorting makes the view's order independent of how the calls are listed.
                    System.Array.Sort(Wmf);
                    // 7 + 1 = 8 into ComboboxwmfLhs.
                    ComboboxwmfLhs = Wmf.Count() + 1;

                    for (int d = 0; d < Wmf.Length; d++)
                    {
                        // Fills the view with the seven sorted entries.
                        ExportListView.Items.Add(Wmf[d]);
                        // ExportListViewwmf receives the same entries.
                        ExportListViewwmf.Add(Wmf[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view for Wmf.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.DocxKey())
            {

                // Docx branch, matched by DocxKey(); the view is cleared first.
                ExportListView.Items.Clear();
                // Gate on the docx pair, independent of the Doc pair.
                if (ComboboxdocxLhs == ComboboxdocxRhs)
                {
                    // The same twenty-five calls as the Doc array, so a fresh Docx build shows the
                    // same list as a fresh Doc build.
                    var Docx = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(),
                        MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt4036Len24(), MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt10012Len18(), MVVMSample.StringTable.StringAt11172Len24(),
                        MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt3508Len28(), MVVMSample.StringTable.StringAt1326Len18(), MVVMSample.StringTable.StringAt960Len28(), MVVMSample.StringTable.StringAt7628Len48(),
                        MVVMSample.StringTable.StringAt2910Len32(), MVVMSample.StringTable.StringAt6344Len16(), MVVMSample.StringTable.StringAt6130Len30(), MVVMSample.StringTable.StringAt2358Len18(), MVVMSample.StringTable.StringAt5226Len14(),
                        MVVMSample.StringTable.StringAt13108Len18(), MVVMSample.StringTable.StringAt12824Len16(), MVVMSample.StringTable.StringAt4112Len14(), MVVMSample.StringTable.StringAt12344Len28(), MVVMSample.StringTable.StringAt6830Len18() };

                    // Sorts the local copy in place.
                    System.Array.Sort(Docx);
                    // 25 + 1 = 26 into ComboboxdocxLhs.
                    ComboboxdocxLhs = Docx.Count() + 1;

                    // d runs from 0 to 24.
                    for (int d = 0; d < Docx.Length; d++)
                    {
                        ExportListView.Items.Add(Docx[d]);
                        // ExportListViewdocx collects the same 25 entries.
                        ExportListViewdocx.Add(Docx[d]);
                    }
                }
                else
                {
                    // Closed gate, so ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.IcoKey())
            {

                // Ico branch, matched by IcoKey(); the view is emptied first.
                ExportListView.Items.Clear();
                // The Ico pair gates this branch alone.
                if (ComboboxicoLhs == ComboboxicoRhs)
                {
                    // The same seven calls as the Emf, Wmf and Bmp arrays.
                    var Ico = new[] { MVVMSample.StringTable.StringAt178Len10(), MVVMSample.StringTable.StringAt1164Len12(), MVVMSample.StringTable.StringAt878Len40(),
                        MVVMSample.StringTable.StringAt32Len36(), MVVMSample.StringTable.StringAt15508Len22(), MVVMSample.StringTable.StringAt15124Len20(),
                        MVVMSample.StringTable.StringAt14480Len20() };

                    // Culture-sensitive in-place sort.
                    System.Array.Sort(Ico);
                    // 7 + 1 = 8 into ComboboxicoLhs.
                    ComboboxicoLhs = Ico.Count() + 1;

                    for (int d = 0; d < Ico.Length; d++)
                    {
                        // The view gets the seven sorted entries.
                        ExportListView.Items.Add(Ico[d]);
                        // ExportListViewico receives the same entries in the same order.
                        ExportListViewico.Add(Ico[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.WmaKey())
            {

                // Wma branch, matched by WmaKey(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the wma pair.
                if (ComboboxwmaLhs == ComboboxwmaRhs)
                {
                    // Nine entries, the same nine calls as the Wmv array. The mp3 array shares six
                    // of them and has StringAt13832Len16 in place of StringAt12698Len16,
                    // StringAt13934Len18 and StringAt13248Len12.
                    var Wma = new[] { MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt14098Len10(), MVVMSample.StringTable.StringAt13934Len18(),
                        MVVMSample.StringTable.StringAt13620Len10(), MVVMSample.StringTable.StringAt13248Len12(), MVVMSample.StringTable.StringAt12846Len10(), MVVMSample.StringTable.StringAt12904Len8() };

                    // Sorts the nine entries.
                    System.Array.Sort(Wma);
                    // Stores 9 + 1 = 10 in ComboboxwmaLhs.
                    ComboboxwmaLhs = Wma.Count() + 1;

                    // d runs from 0 to 8.
                    for (int d = 0; d < Wma.Length; d++)
                    {
                        ExportListView.Items.Add(Wma[d]);
                        // ExportListViewwma collects the same nine entries.
                        ExportListViewwma.Add(Wma[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.WmvKey())
            {
                // Wmv branch, matched by WmvKey(); the view is emptied first.
                ExportListView.Items.Clear();
                // The Wmv pair is separate from the Wma pair.
                if (ComboboxwmvLhs == ComboboxwmvRhs)
                {
                    // The same nine calls as the Wma array.
                    var Wmv = new[] { MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt14098Len10(), MVVMSample.StringTable.StringAt13934Len18(),
                        MVVMSample.StringTable.StringAt13620Len10(), MVVMSample.StringTable.StringAt13248Len12(), MVVMSample.StringTable.StringAt12846Len10(), MVVMSample.StringTable.StringAt12904Len8() };

                    // Sorting gives Wma and Wmv the same order on one machine.
                    System.Array.Sort(Wmv);
                    // 9 + 1 = 10 into ComboboxwmvLhs.
                    ComboboxwmvLhs = Wmv.Count() + 1;

                    for (int d = 0; d < Wmv.Length; d++)
                    {
                        // Fills the view with the nine sorted entries.
                        ExportListView.Items.Add(Wmv[d]);
                        // ExportListViewwmv gets the same entries.
                        ExportListViewwmv.Add(Wmv[d]);
                    }
                }
                else
                {
                    // Closed gate, so ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.Mp3Key())
            {

                // mp3 branch, matched by Mp3Key(); the view is cleared first.
                ExportListView.Items.Clear();
                // Gate on Comboboxmp3Lhs and Comboboxmp3Rhs.
                if (Comboboxmp3Lhs == Comboboxmp3Rhs)
                {
                    // Seven entries, a shorter list than the Wma and Wmv arrays (see the Wma array
                    // for the calls they share).
                    var mp3 = new[] { MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt7988Len10(),
                        MVVMSample.StringTable.StringAt14098Len10(), MVVMSample.StringTable.StringAt13620Len10(), MVVMSample.StringTable.StringAt12846Len10(), MVVMSample.StringTable.StringAt12904Len8() };

                    // Sorts the seven entries.
                    System.Array.Sort(mp3);
                    // Stores 7 + 1 = 8 in Comboboxmp3Lhs.
                    Comboboxmp3Lhs = mp3.Count() + 1;

                    for (int d = 0; d < mp3.Length; d++)
                    {
                        // The view receives the seven sorted entries.
                        ExportListView.Items.Add(mp3[d]);
                        // ExportListViewmp3 receives the same entries.
                        ExportListViewmp3.Add(mp3[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.PdfKey())
            {

                // pdf branch, matched by PdfKey(); the view is emptied first.
                ExportListView.Items.Clear();
                // The pdf pair gates this branch.
                if (ComboboxpdfLhs == ComboboxpdfRhs)
                {
                    // Twenty-three entries. The first five calls are the same as the first five of
                    // the Odg, Odt, Odp, Ods and Ott arrays, and the remaining eighteen are
                    // specific to this list apart from StringAt10012Len18, which the Doc family
                    // also uses.
                    var pdf = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt13832Len16(),
                        MVVMSample.StringTable.StringAt12758Len18(), MVVMSample.StringTable.StringAt12474Len16(), MVVMSample.StringTable.StringAt12218Len20(), MVVMSample.StringTable.StringAt11926Len22(), MVVMSample.StringTable.StringAt11300Len20(),
                        MVVMSample.StringTable.StringAt10938Len30(), MVVMSample.StringTable.StringAt10066Len30(), MVVMSample.StringTable.StringAt9682Len22(), MVVMSample.StringTable.StringAt9256Len20(), MVVMSample.StringTable.StringAt10012Len18(),
                        MVVMSample.StringTable.StringAt1296Len20(), MVVMSample.StringTable.StringAt8654Len18(), MVVMSample.StringTable.StringAt8254Len20(), MVVMSample.StringTable.StringAt7892Len16(), MVVMSample.StringTable.StringAt7514Len30(),
                        MVVMSample.StringTable.StringAt7058Len16(), MVVMSample.StringTable.StringAt6848Len16(), MVVMSample.StringTable.StringAt6410Len24() };

                    // Sorts all 23 entries with the current culture's ordering.
                    System.Array.Sort(pdf);
                    // Stores 23 + 1 = 24 in ComboboxpdfLhs.
                    ComboboxpdfLhs = pdf.Count() + 1;

                    // d runs from 0 to 22.
                    for (int d = 0; d < pdf.Length; d++)
                    {
                        ExportListView.Items.Add(pdf[d]);
                        // ExportListViewpdf collects the same 23 entries.
                        ExportListViewpdf.Add(pdf[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view for pdf.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.JpgKey())
            {

                // jpg branch, matched by JpgKey(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the jpg pair. With a list this long, the gate also keeps repeated
                // selections from building and sorting it again.
                if (ComboboxjpgLhs == ComboboxjpgRhs)
                {
                    // The largest array in the method: 38 rows of five calls plus a final row of
                    // two, 192 entries in all. The tif and png branches list the same calls in the
                    // same order.
                    var jpg = new[] { MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt2960Len32(), MVVMSample.StringTable.StringAt5648Len22(), MVVMSample.StringTable.StringAt5148Len26(), MVVMSample.StringTable.StringAt5390Len22(),
                        MVVMSample.StringTable.StringAt4084Len22(), MVVMSample.StringTable.StringAt3612Len28(), MVVMSample.StringTable.StringAt3186Len32(), MVVMSample.StringTable.StringAt9908Len32(), MVVMSample.StringTable.StringAt13934Len18(),
                        MVVMSample.StringTable.StringAt1994Len18(), MVVMSample.StringTable.StringAt1694Len24(), MVVMSample.StringTable.StringAt8894Len24(), MVVMSample.StringTable.StringAt8498Len38(), MVVMSample.StringTable.StringAt7830Len22(),
                        MVVMSample.StringTable.StringAt7310Len14(), MVVMSample.StringTable.StringAt15466Len24(), MVVMSample.StringTable.StringAt14856Len22(), MVVMSample.StringTable.StringAt5902Len22(), MVVMSample.StringTable.StringAt13450Len30(),
                        MVVMSample.StringTable.StringAt13260Len32(), MVVMSample.StringTable.StringAt12808Len16(), MVVMSample.StringTable.StringAt12542Len10(), MVVMSample.StringTable.StringAt4070Len14(), MVVMSample.StringTable.StringAt6758Len20(),
                        MVVMSample.StringTable.StringAt2378Len20(), MVVMSample.StringTable.StringAt11228Len34(), MVVMSample.StringTable.StringAt2378Len50(), MVVMSample.StringTable.StringAt2378Len40(), MVVMSample.StringTable.StringAt4646Len22(),
                        MVVMSample.StringTable.StringAt8558Len34(), MVVMSample.StringTable.StringAt7978Len20(), MVVMSample.StringTable.StringAt15442Len16(), MVVMSample.StringTable.StringAt7266Len12(), MVVMSample.StringTable.StringAt2970Len22(),
                        MVVMSample.StringTable.StringAt14074Len24(), MVVMSample.StringTable.StringAt6266Len30(), MVVMSample.StringTable.StringAt5804Len24(), MVVMSample.StringTable.StringAt5314Len20(), MVVMSample.StringTable.StringAt4860Len22(),
                        MVVMSample.StringTable.StringAt11964Len30(), MVVMSample.StringTable.StringAt3848Len26(), MVVMSample.StringTable.StringAt3308Len16(), MVVMSample.StringTable.StringAt3046Len30(), MVVMSample.StringTable.StringAt1344Len24(),
                        MVVMSample.StringTable.StringAt9242Len14(), MVVMSample.StringTable.StringAt1826Len24(), MVVMSample.StringTable.StringAt1368Len42(), MVVMSample.StringTable.StringAt590Len20(), MVVMSample.StringTable.StringAt92Len26(),
                        MVVMSample.StringTable.StringAt6962Len16(), MVVMSample.StringTable.StringAt13848Len40(), MVVMSample.StringTable.StringAt13038Len14(), MVVMSample.StringTable.StringAt14178Len14(), MVVMSample.StringTable.StringAt13968Len20(),
                        MVVMSample.StringTable.StringAt5082Len26(), MVVMSample.StringTable.StringAt13052Len28(), MVVMSample.StringTable.StringAt12588Len30(), MVVMSample.StringTable.StringAt12158Len30(), MVVMSample.StringTable.StringAt11570Len40(),
                        MVVMSample.StringTable.StringAt10586Len40(), MVVMSample.StringTable.StringAt9800Len46(), MVVMSample.StringTable.StringAt9044Len40(), MVVMSample.StringTable.StringAt6740Len38(), MVVMSample.StringTable.StringAt7676Len60(),
                        MVVMSample.StringTable.StringAt6778Len52(), MVVMSample.StringTable.StringAt12714Len44(), MVVMSample.StringTable.StringAt12018Len38(), MVVMSample.StringTable.StringAt4230Len26(), MVVMSample.StringTable.StringAt3802Len46(),
                        MVVMSample.StringTable.StringAt2942Len50(), MVVMSample.StringTable.StringAt2038Len42(), MVVMSample.StringTable.StringAt1410Len36(), MVVMSample.StringTable.StringAt714Len38(), MVVMSample.StringTable.StringAt15956Len42(),
                        MVVMSample.StringTable.StringAt15402Len40(), MVVMSample.StringTable.StringAt12056Len30(), MVVMSample.StringTable.StringAt4678Len44(), MVVMSample.StringTable.StringAt12956Len52(), MVVMSample.StringTable.StringAt9388Len48(),
                        MVVMSample.StringTable.StringAt8592Len42(), MVVMSample.StringTable.StringAt10176Len48(), MVVMSample.StringTable.StringAt9462Len42(), MVVMSample.StringTable.StringAt15560Len50(), MVVMSample.StringTable.StringAt14398Len50(),
                        MVVMSample.StringTable.StringAt13548Len50(), MVVMSample.StringTable.StringAt12650Len34(), MVVMSample.StringTable.StringAt5692Len26(), MVVMSample.StringTable.StringAt15166Len16(), MVVMSample.StringTable.StringAt4788Len14(),
                        MVVMSample.StringTable.StringAt10878Len26(), MVVMSample.StringTable.StringAt988Len32(), MVVMSample.StringTable.StringAt3346Len32(), MVVMSample.StringTable.StringAt2776Len34(), MVVMSample.StringTable.StringAt2266Len12(),
                        MVVMSample.StringTable.StringAt1958Len16(), MVVMSample.StringTable.StringAt14192Len24(), MVVMSample.StringTable.StringAt7408Len30(), MVVMSample.StringTable.StringAt668Len30(), MVVMSample.StringTable.StringAt0Len32(),
                        MVVMSample.StringTable.StringAt15530Len22(), MVVMSample.StringTable.StringAt11772Len18(), MVVMSample.StringTable.StringAt14500Len32(), MVVMSample.StringTable.StringAt14008Len22(), MVVMSample.StringTable.StringAt3962Len22(),
                        MVVMSample.StringTable.StringAt9662Len20(), MVVMSample.StringTable.StringAt3116Len20(), MVVMSample.StringTable.StringAt2722Len20(), MVVMSample.StringTable.StringAt2350Len28(), MVVMSample.StringTable.StringAt11726Len28(),
                        MVVMSample.StringTable.StringAt11036Len12(), MVVMSample.StringTable.StringAt1100Len26(), MVVMSample.StringTable.StringAt9994Len18(), MVVMSample.StringTable.StringAt9750Len18(), MVVMSample.StringTable.StringAt9446Len16(),
                        MVVMSample.StringTable.StringAt9132Len48(), MVVMSample.StringTable.StringAt14344Len54(), MVVMSample.StringTable.StringAt7360Len48(), MVVMSample.StringTable.StringAt12570Len18(), MVVMSample.StringTable.StringAt12296Len26(),
                        MVVMSample.StringTable.StringAt11900Len26(), MVVMSample.StringTable.StringAt5390Len42(), MVVMSample.StringTable.StringAt10134Len42(), MVVMSample.StringTable.StringAt15754Len24(), MVVMSample.StringTable.StringAt9020Len24(),
                        MVVMSample.StringTable.StringAt2810Len38(), MVVMSample.StringTable.StringAt8018Len24(), MVVMSample.StringTable.StringAt1772Len30(), MVVMSample.StringTable.StringAt1244Len26(), MVVMSample.StringTable.StringAt12388Len20(),
                        MVVMSample.StringTable.StringAt170Len18(), MVVMSample.StringTable.StringAt15904Len20(), MVVMSample.StringTable.StringAt15650Len20(), MVVMSample.StringTable.StringAt15344Len30(), MVVMSample.StringTable.StringAt4462Len32(),
                        MVVMSample.StringTable.StringAt13916Len18(), MVVMSample.StringTable.StringAt13602Len18(), MVVMSample.StringTable.StringAt8724Len16(), MVVMSample.StringTable.StringAt12878Len26(), MVVMSample.StringTable.StringAt12490Len24(),
                        MVVMSample.StringTable.StringAt12104Len28(), MVVMSample.StringTable.StringAt11544Len26(), MVVMSample.StringTable.StringAt11006Len30(), MVVMSample.StringTable.StringAt11498Len26(), MVVMSample.StringTable.StringAt1616Len24(),
                        MVVMSample.StringTable.StringAt15374Len28(), MVVMSample.StringTable.StringAt8876Len18(), MVVMSample.StringTable.StringAt8634Len20(), MVVMSample.StringTable.StringAt8172Len20(), MVVMSample.StringTable.StringAt7868Len24(),
                        MVVMSample.StringTable.StringAt7336Len24(), MVVMSample.StringTable.StringAt6978Len28(), MVVMSample.StringTable.StringAt6434Len34(), MVVMSample.StringTable.StringAt5952Len32(), MVVMSample.StringTable.StringAt5362Len28(),
                        MVVMSample.StringTable.StringAt5368Len22(), MVVMSample.StringTable.StringAt4256Len24(), MVVMSample.StringTable.StringAt3884Len34(), MVVMSample.StringTable.StringAt3258Len18(), MVVMSample.StringTable.StringAt2858Len16(),
                        MVVMSample.StringTable.StringAt13210Len16(), MVVMSample.StringTable.StringAt7544Len28(), MVVMSample.StringTable.StringAt7112Len28(), MVVMSample.StringTable.StringAt12006Len12(), MVVMSample.StringTable.StringAt1176Len22(),
                        MVVMSample.StringTable.StringAt6024Len28(), MVVMSample.StringTable.StringAt10408Len24(), MVVMSample.StringTable.StringAt15686Len30(), MVVMSample.StringTable.StringAt3934Len22(), MVVMSample.StringTable.StringAt3934Len28(),
                        MVVMSample.StringTable.StringAt3324Len22(), MVVMSample.StringTable.StringAt2882Len22(), MVVMSample.StringTable.StringAt2546Len16(), MVVMSample.StringTable.StringAt12840Len16(), MVVMSample.StringTable.StringAt12552Len18(),
                        MVVMSample.StringTable.StringAt11524Len20(), MVVMSample.StringTable.StringAt10526Len32(), MVVMSample.StringTable.StringAt11204Len24(), MVVMSample.StringTable.StringAt10660Len34(), MVVMSample.StringTable.StringAt15490Len18(),
                        MVVMSample.StringTable.StringAt15144Len22(), MVVMSample.StringTable.StringAt14448Len22(), MVVMSample.StringTable.StringAt14030Len24(), MVVMSample.StringTable.StringAt8536Len22(), MVVMSample.StringTable.StringAt8078Len26(),
                        MVVMSample.StringTable.StringAt7572Len20(), MVVMSample.StringTable.StringAt7238Len28(), MVVMSample.StringTable.StringAt7238Len22(), MVVMSample.StringTable.StringAt6382Len28(), MVVMSample.StringTable.StringAt5924Len28(),
                        MVVMSample.StringTable.StringAt5448Len40(), MVVMSample.StringTable.StringAt3458Len44() };


                    // Sorting 192 strings uses the culture-sensitive default comparer. Calls that
                    // share a starting number but differ in length, such as StringAt2378Len20,
                    // StringAt2378Len40 and StringAt2378Len50, are still separate entries, each
                    // placed by its own text.
                    System.Array.Sort(jpg);
                    // Stores 192 + 1 = 193 in ComboboxjpgLhs.
                    ComboboxjpgLhs = jpg.Count() + 1;

                    // d runs from 0 to 191, adding each entry to both targets.
                    for (int d = 0; d < jpg.Length; d++)
                    {
                        // Every entry is added to the view one at a time.
                        ExportListView.Items.Add(jpg[d]);
                        // ExportListViewjpg gets the same 192 entries in sorted order.
                        ExportListViewjpg.Add(jpg[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view for jpg.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.TifKey())
            {
                // tif branch, matched by TifKey(); the view is emptied first.
                ExportListView.Items.Clear();
                // The tif pair is independent of the jpg and png pairs.
                if (ComboboxtifLhs == ComboboxtifRhs)
                {
                    // The same 192 calls as the jpg array, so a fresh tif build shows the same
                    // list.
                    var tif = new[] { MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt2960Len32(), MVVMSample.StringTable.StringAt5648Len22(), MVVMSample.StringTable.StringAt5148Len26(), MVVMSample.StringTable.StringAt5390Len22(),
                                    MVVMSample.StringTable.StringAt4084Len22(), MVVMSample.StringTable.StringAt3612Len28(), MVVMSample.StringTable.StringAt3186Len32(), MVVMSample.StringTable.StringAt9908Len32(), MVVMSample.StringTable.StringAt13934Len18(),
                                    MVVMSample.StringTable.StringAt1994Len18(), MVVMSample.StringTable.StringAt1694Len24(), MVVMSample.StringTable.StringAt8894Len24(), MVVMSample.StringTable.StringAt8498Len38(), MVVMSample.StringTable.StringAt7830Len22(),
                                    MVVMSample.StringTable.StringAt7310Len14(), MVVMSample.StringTable.StringAt15466Len24(), MVVMSample.StringTable.StringAt14856Len22(), MVVMSample.StringTable.StringAt5902Len22(), MVVMSample.StringTable.StringAt13450Len30(),
                                    MVVMSample.StringTable.StringAt13260Len32(), MVVMSample.StringTable.StringAt12808Len16(), MVVMSample.StringTable.StringAt12542Len10(), MVVMSample.StringTable.StringAt4070Len14(), MVVMSample.StringTable.StringAt6758Len20(),
                                    MVVMSample.StringTable.StringAt2378Len20(), MVVMSample.StringTable.StringAt11228Len34(), MVVMSample.StringTable.StringAt2378Len50(), MVVMSample.StringTable.StringAt2378Len40(), MVVMSample.StringTable.StringAt4646Len22(),
                                    MVVMSample.StringTable.StringAt8558Len34(), MVVMSample.StringTable.StringAt7978Len20(), MVVMSample.StringTable.StringAt15442Len16(), MVVMSample.StringTable.StringAt7266Len12(), MVVMSample.StringTable.StringAt2970Len22(),
                                    MVVMSample.StringTable.StringAt14074Len24(), MVVMSample.StringTable.StringAt6266Len30(), MVVMSample.StringTable.StringAt5804Len24(), MVVMSample.StringTable.StringAt5314Len20(), MVVMSample.StringTable.StringAt4860Len22(),
                                    MVVMSample.StringTable.StringAt11964Len30(), MVVMSample.StringTable.StringAt3848Len26(), MVVMSample.StringTable.StringAt3308Len16(), MVVMSample.StringTable.StringAt3046Len30(), MVVMSample.StringTable.StringAt1344Len24(),
                                    MVVMSample.StringTable.StringAt9242Len14(), MVVMSample.StringTable.StringAt1826Len24(), MVVMSample.StringTable.StringAt1368Len42(), MVVMSample.StringTable.StringAt590Len20(), MVVMSample.StringTable.StringAt92Len26(),
                                    MVVMSample.StringTable.StringAt6962Len16(), MVVMSample.StringTable.StringAt13848Len40(), MVVMSample.StringTable.StringAt13038Len14(), MVVMSample.StringTable.StringAt14178Len14(), MVVMSample.StringTable.StringAt13968Len20(),
                                    MVVMSample.StringTable.StringAt5082Len26(), MVVMSample.StringTable.StringAt13052Len28(), MVVMSample.StringTable.StringAt12588Len30(), MVVMSample.StringTable.StringAt12158Len30(), MVVMSample.StringTable.StringAt11570Len40(),
                                    MVVMSample.StringTable.StringAt10586Len40(), MVVMSample.StringTable.StringAt9800Len46(), MVVMSample.StringTable.StringAt9044Len40(), MVVMSample.StringTable.StringAt6740Len38(), MVVMSample.StringTable.StringAt7676Len60(),
                                    MVVMSample.StringTable.StringAt6778Len52(), MVVMSample.StringTable.StringAt12714Len44(), MVVMSample.StringTable.StringAt12018Len38(), MVVMSample.StringTable.StringAt4230Len26(), MVVMSample.StringTable.StringAt3802Len46(),
                                    MVVMSample.StringTable.StringAt2942Len50(), MVVMSample.StringTable.StringAt2038Len42(), MVVMSample.StringTable.StringAt1410Len36(), MVVMSample.StringTable.StringAt714Len38(), MVVMSample.StringTable.StringAt15956Len42(),
                                    MVVMSample.StringTable.StringAt15402Len40(), MVVMSample.StringTable.StringAt12056Len30(), MVVMSample.StringTable.StringAt4678Len44(), MVVMSample.StringTable.StringAt12956Len52(), MVVMSample.StringTable.StringAt9388Len48(),
                                    MVVMSample.StringTable.StringAt8592Len42(), MVVMSample.StringTable.StringAt10176Len48(), MVVMSample.StringTable.StringAt9462Len42(), MVVMSample.StringTable.StringAt15560Len50(), MVVMSample.StringTable.StringAt14398Len50(),
                                    MVVMSample.StringTable.StringAt13548Len50(), MVVMSample.StringTable.StringAt12650Len34(), MVVMSample.StringTable.StringAt5692Len26(), MVVMSample.StringTable.StringAt15166Len16(), MVVMSample.StringTable.StringAt4788Len14(),
                                    MVVMSample.StringTable.StringAt10878Len26(), MVVMSample.StringTable.StringAt988Len32(), MVVMSample.StringTable.StringAt3346Len32(), MVVMSample.StringTable.StringAt2776Len34(), MVVMSample.StringTable.StringAt2266Len12(),
                                    MVVMSample.StringTable.StringAt1958Len16(), MVVMSample.StringTable.StringAt14192Len24(), MVVMSample.StringTable.StringAt7408Len30(), MVVMSample.StringTable.StringAt668Len30(), MVVMSample.StringTable.StringAt0Len32(),
                                    MVVMSample.StringTable.StringAt15530Len22(), MVVMSample.StringTable.StringAt11772Len18(), MVVMSample.StringTable.StringAt14500Len32(), MVVMSample.StringTable.StringAt14008Len22(), MVVMSample.StringTable.StringAt3962Len22(),
                                    MVVMSample.StringTable.StringAt9662Len20(), MVVMSample.StringTable.StringAt3116Len20(), MVVMSample.StringTable.StringAt2722Len20(), MVVMSample.StringTable.StringAt2350Len28(), MVVMSample.StringTable.StringAt11726Len28(),
                                    MVVMSample.StringTable.StringAt11036Len12(), MVVMSample.StringTable.StringAt1100Len26(), MVVMSample.StringTable.StringAt9994Len18(), MVVMSample.StringTable.StringAt9750Len18(), MVVMSample.StringTable.StringAt9446Len16(),
                                    MVVMSample.StringTable.StringAt9132Len48(), MVVMSample.StringTable.StringAt14344Len54(), MVVMSample.StringTable.StringAt7360Len48(), MVVMSample.StringTable.StringAt12570Len18(), MVVMSample.StringTable.StringAt12296Len26(),
                                    MVVMSample.StringTable.StringAt11900Len26(), MVVMSample.StringTable.StringAt5390Len42(), MVVMSample.StringTable.StringAt10134Len42(), MVVMSample.StringTable.StringAt15754Len24(), MVVMSample.StringTable.StringAt9020Len24(),
                                    MVVMSample.StringTable.StringAt2810Len38(), MVVMSample.StringTable.StringAt8018Len24(), MVVMSample.StringTable.StringAt1772Len30(), MVVMSample.StringTable.StringAt1244Len26(), MVVMSample.StringTable.StringAt12388Len20(),
                                    MVVMSample.StringTable.StringAt170Len18(), MVVMSample.StringTable.StringAt15904Len20(), MVVMSample.StringTable.StringAt15650Len20(), MVVMSample.StringTable.StringAt15344Len30(), MVVMSample.StringTable.StringAt4462Len32(),
                                    MVVMSample.StringTable.StringAt13916Len18(), MVVMSample.StringTable.StringAt13602Len18(), MVVMSample.StringTable.StringAt8724Len16(), MVVMSample.StringTable.StringAt12878Len26(), MVVMSample.StringTable.StringAt12490Len24(),
                                    MVVMSample.StringTable.StringAt12104Len28(), MVVMSample.StringTable.StringAt11544Len26(), MVVMSample.StringTable.StringAt11006Len30(), MVVMSample.StringTable.StringAt11498Len26(), MVVMSample.StringTable.StringAt1616Len24(),
                                    MVVMSample.StringTable.StringAt15374Len28(), MVVMSample.StringTable.StringAt8876Len18(), MVVMSample.StringTable.StringAt8634Len20(), MVVMSample.StringTable.StringAt8172Len20(), MVVMSample.StringTable.StringAt7868Len24(),
                                    MVVMSample.StringTable.StringAt7336Len24(), MVVMSample.StringTable.StringAt6978Len28(), MVVMSample.StringTable.StringAt6434Len34(), MVVMSample.StringTable.StringAt5952Len32(), MVVMSample.StringTable.StringAt5362Len28(),
                                    MVVMSample.StringTable.StringAt5368Len22(), MVVMSample.StringTable.StringAt4256Len24(), MVVMSample.StringTable.StringAt3884Len34(), MVVMSample.StringTable.StringAt3258Len18(), MVVMSample.StringTable.StringAt2858Len16(),
                                    MVVMSample.StringTable.StringAt13210Len16(), MVVMSample.StringTable.StringAt7544Len28(), MVVMSample.StringTable.StringAt7112Len28(), MVVMSample.StringTable.StringAt12006Len12(), MVVMSample.StringTable.StringAt1176Len22(),
                                    MVVMSample.StringTable.StringAt6024Len28(), MVVMSample.StringTable.StringAt10408Len24(), MVVMSample.StringTable.StringAt15686Len30(), MVVMSample.StringTable.StringAt3934Len22(), MVVMSample.StringTable.StringAt3934Len28(),
                                    MVVMSample.StringTable.StringAt3324Len22(), MVVMSample.StringTable.StringAt2882Len22(), MVVMSample.StringTable.StringAt2546Len16(), MVVMSample.StringTable.StringAt12840Len16(), MVVMSample.StringTable.StringAt12552Len18(),
                                    MVVMSample.StringTable.StringAt11524Len20(), MVVMSample.StringTable.StringAt10526Len32(), MVVMSample.StringTable.StringAt11204Len24(), MVVMSample.StringTable.StringAt10660Len34(), MVVMSample.StringTable.StringAt15490Len18(),
                                    MVVMSample.StringTable.StringAt15144Len22(), MVVMSample.StringTable.StringAt14448Len22(), MVVMSample.StringTable.StringAt14030Len24(), MVVMSample.StringTable.StringAt8536Len22(), MVVMSample.StringTable.StringAt8078Len26(),
                                    MVVMSample.StringTable.StringAt7572Len20(), MVVMSample.StringTable.StringAt7238Len28(), MVVMSample.StringTable.StringAt7238Len22(), MVVMSample.StringTable.StringAt6382Len28(), MVVMSample.StringTable.StringAt5924Len28(),
                                    MVVMSample.StringTable.StringAt5448Len40(), MVVMSample.StringTable.StringAt3458Len44() };

                    // Sorts the tif copy the same way as the jpg one.
                    System.Array.Sort(tif);
                    // 192 + 1 = 193 into ComboboxtifLhs.
                    ComboboxtifLhs = tif.Count() + 1;

                    // d runs from 0 to 191.
                    for (int d = 0; d < tif.Length; d++)
                    {
                        // Fills the view with the sorted entries.
                        ExportListView.Items.Add(tif[d]);
                        // ExportListViewtif gets the same entries.
                        ExportListViewtif.Add(tif[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view for tif.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt1488Len8())
            {

                // Compared with StringAt1488Len8() rather than a named key method; the comparison
                // is the same ordinal string equality as in the other branches. The view is
                // emptied first.
                ExportListView.Items.Clear();
                // Gate on the png pair.
                if (ComboboxpngLhs == ComboboxpngRhs)
                {
                    // The same 192 calls as the jpg and tif arrays.
                    var png = new[] { MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt2960Len32(), MVVMSample.StringTable.StringAt5648Len22(), MVVMSample.StringTable.StringAt5148Len26(), MVVMSample.StringTable.StringAt5390Len22(),
                MVVMSample.StringTable.StringAt4084Len22(), MVVMSample.StringTable.StringAt3612Len28(), MVVMSample.StringTable.StringAt3186Len32(), MVVMSample.StringTable.StringAt9908Len32(), MVVMSample.StringTable.StringAt13934Len18(),
                MVVMSample.StringTable.StringAt1994Len18(), MVVMSample.StringTable.StringAt1694Len24(), MVVMSample.StringTable.StringAt8894Len24(), MVVMSample.StringTable.StringAt8498Len38(), MVVMSample.StringTable.StringAt7830Len22(),
                MVVMSample.StringTable.StringAt7310Len14(), MVVMSample.StringTable.StringAt15466Len24(), MVVMSample.StringTable.StringAt14856Len22(), MVVMSample.StringTable.StringAt5902Len22(), MVVMSample.StringTable.StringAt13450Len30(),
                MVVMSample.StringTable.StringAt13260Len32(), MVVMSample.StringTable.StringAt12808Len16(), MVVMSample.StringTable.StringAt12542Len10(), MVVMSample.StringTable.StringAt4070Len14(), MVVMSample.StringTable.StringAt6758Len20(),
                MVVMSample.StringTable.StringAt2378Len20(), MVVMSample.StringTable.StringAt11228Len34(), MVVMSample.StringTable.StringAt2378Len50(), MVVMSample.StringTable.StringAt2378Len40(), MVVMSample.StringTable.StringAt4646Len22(),
                MVVMSample.StringTable.StringAt8558Len34(), MVVMSample.StringTable.StringAt7978Len20(), MVVMSample.StringTable.StringAt15442Len16(), MVVMSample.StringTable.StringAt7266Len12(), MVVMSample.StringTable.StringAt2970Len22(),
                MVVMSample.StringTable.StringAt14074Len24(), MVVMSample.StringTable.StringAt6266Len30(), MVVMSample.StringTable.StringAt5804Len24(), MVVMSample.StringTable.StringAt5314Len20(), MVVMSample.StringTable.StringAt4860Len22(),
                MVVMSample.StringTable.StringAt11964Len30(), MVVMSample.StringTable.StringAt3848Len26(), MVVMSample.StringTable.StringAt3308Len16(), MVVMSample.StringTable.StringAt3046Len30(), MVVMSample.StringTable.StringAt1344Len24(),
                MVVMSample.StringTable.StringAt9242Len14(), MVVMSample.StringTable.StringAt1826Len24(), MVVMSample.StringTable.StringAt1368Len42(), MVVMSample.StringTable.StringAt590Len20(), MVVMSample.StringTable.StringAt92Len26(),
                MVVMSample.StringTable.StringAt6962Len16(), MVVMSample.StringTable.StringAt13848Len40(), MVVMSample.StringTable.StringAt13038Len14(), MVVMSample.StringTable.StringAt14178Len14(), MVVMSample.StringTable.StringAt13968Len20(),
                MVVMSample.StringTable.StringAt5082Len26(), MVVMSample.StringTable.StringAt13052Len28(), MVVMSample.StringTable.StringAt12588Len30(), MVVMSample.StringTable.StringAt12158Len30(), MVVMSample.StringTable.StringAt11570Len40(),
                MVVMSample.StringTable.StringAt10586Len40(), MVVMSample.StringTable.StringAt9800Len46(), MVVMSample.StringTable.StringAt9044Len40(), MVVMSample.StringTable.StringAt6740Len38(), MVVMSample.StringTable.StringAt7676Len60(),
                MVVMSample.StringTable.StringAt6778Len52(), MVVMSample.StringTable.StringAt12714Len44(), MVVMSample.StringTable.StringAt12018Len38(), MVVMSample.StringTable.StringAt4230Len26(), MVVMSample.StringTable.StringAt3802Len46(),
                MVVMSample.StringTable.StringAt2942Len50(), MVVMSample.StringTable.StringAt2038Len42(), MVVMSample.StringTable.StringAt1410Len36(), MVVMSample.StringTable.StringAt714Len38(), MVVMSample.StringTable.StringAt15956Len42(),
                MVVMSample.StringTable.StringAt15402Len40(), MVVMSample.StringTable.StringAt12056Len30(), MVVMSample.StringTable.StringAt4678Len44(), MVVMSample.StringTable.StringAt12956Len52(), MVVMSample.StringTable.StringAt9388Len48(),
                MVVMSample.StringTable.StringAt8592Len42(), MVVMSample.StringTable.StringAt10176Len48(), MVVMSample.StringTable.StringAt9462Len42(), MVVMSample.StringTable.StringAt15560Len50(), MVVMSample.StringTable.StringAt14398Len50(),
                MVVMSample.StringTable.StringAt13548Len50(), MVVMSample.StringTable.StringAt12650Len34(), MVVMSample.StringTable.StringAt5692Len26(), MVVMSample.StringTable.StringAt15166Len16(), MVVMSample.StringTable.StringAt4788Len14(),
                MVVMSample.StringTable.StringAt10878Len26(), MVVMSample.StringTable.StringAt988Len32(), MVVMSample.StringTable.StringAt3346Len32(), MVVMSample.StringTable.StringAt2776Len34(), MVVMSample.StringTable.StringAt2266Len12(),
                MVVMSample.StringTable.StringAt1958Len16(), MVVMSample.StringTable.StringAt14192Len24(), MVVMSample.StringTable.StringAt7408Len30(), MVVMSample.StringTable.StringAt668Len30(), MVVMSample.StringTable.StringAt0Len32(),
                MVVMSample.StringTable.StringAt15530Len22(), MVVMSample.StringTable.StringAt11772Len18(), MVVMSample.StringTable.StringAt14500Len32(), MVVMSample.StringTable.StringAt14008Len22(), MVVMSample.StringTable.StringAt3962Len22(),
                MVVMSample.StringTable.StringAt9662Len20(), MVVMSample.StringTable.StringAt3116Len20(), MVVMSample.StringTable.StringAt2722Len20(), MVVMSample.StringTable.StringAt2350Len28(), MVVMSample.StringTable.StringAt11726Len28(),
                MVVMSample.StringTable.StringAt11036Len12(), MVVMSample.StringTable.StringAt1100Len26(), MVVMSample.StringTable.StringAt9994Len18(), MVVMSample.StringTable.StringAt9750Len18(), MVVMSample.StringTable.StringAt9446Len16(),
                MVVMSample.StringTable.StringAt9132Len48(), MVVMSample.StringTable.StringAt14344Len54(), MVVMSample.StringTable.StringAt7360Len48(), MVVMSample.StringTable.StringAt12570Len18(), MVVMSample.StringTable.StringAt12296Len26(),
                MVVMSample.StringTable.StringAt11900Len26(), MVVMSample.StringTable.StringAt5390Len42(), MVVMSample.StringTable.StringAt10134Len42(), MVVMSample.StringTable.StringAt15754Len24(), MVVMSample.StringTable.StringAt9020Len24(),
                MVVMSample.StringTable.StringAt2810Len38(), MVVMSample.StringTable.StringAt8018Len24(), MVVMSample.StringTable.StringAt1772Len30(), MVVMSample.StringTable.StringAt1244Len26(), MVVMSample.StringTable.StringAt12388Len20(),
                MVVMSample.StringTable.StringAt170Len18(), MVVMSample.StringTable.StringAt15904Len20(), MVVMSample.StringTable.StringAt15650Len20(), MVVMSample.StringTable.StringAt15344Len30(), MVVMSample.StringTable.StringAt4462Len32(),
                MVVMSample.StringTable.StringAt13916Len18(), MVVMSample.StringTable.StringAt13602Len18(), MVVMSample.StringTable.StringAt8724Len16(), MVVMSample.StringTable.StringAt12878Len26(), MVVMSample.StringTable.StringAt12490Len24(),
                MVVMSample.StringTable.StringAt12104Len28(), MVVMSample.StringTable.StringAt11544Len26(), MVVMSample.StringTable.StringAt11006Len30(), MVVMSample.StringTable.StringAt11498Len26(), MVVMSample.StringTable.StringAt1616Len24(),
                MVVMSample.StringTable.StringAt15374Len28(), MVVMSample.StringTable.StringAt8876Len18(), MVVMSample.StringTable.StringAt8634Len20(), MVVMSample.StringTable.StringAt8172Len20(), MVVMSample.StringTable.StringAt7868Len24(),
                MVVMSample.StringTable.StringAt7336Len24(), MVVMSample.StringTable.StringAt6978Len28(), MVVMSample.StringTable.StringAt6434Len34(), MVVMSample.StringTable.StringAt5952Len32(), MVVMSample.StringTable.StringAt5362Len28(),
                MVVMSample.StringTable.StringAt5368Len22(), MVVMSample.StringTable.StringAt4256Len24(), MVVMSample.StringTable.StringAt3884Len34(), MVVMSample.StringTable.StringAt3258Len18(), MVVMSample.StringTable.StringAt2858Len16(),
                MVVMSample.StringTable.StringAt13210Len16(), MVVMSample.StringTable.StringAt7544Len28(), MVVMSample.StringTable.StringAt7112Len28(), MVVMSample.StringTable.StringAt12006Len12(), MVVMSample.StringTable.StringAt1176Len22(),
                MVVMSample.StringTable.StringAt6024Len28(), MVVMSample.StringTable.StringAt10408Len24(), MVVMSample.StringTable.StringAt15686Len30(), MVVMSample.StringTable.StringAt3934Len22(), MVVMSample.StringTable.StringAt3934Len28(),
                MVVMSample.StringTable.StringAt3324Len22(), MVVMSample.StringTable.StringAt2882Len22(), MVVMSample.StringTable.StringAt2546Len16(), MVVMSample.StringTable.StringAt12840Len16(), MVVMSample.StringTable.StringAt12552Len18(),
                MVVMSample.StringTable.StringAt11524Len20(), MVVMSample.StringTable.StringAt10526Len32(), MVVMSample.StringTable.StringAt11204Len24(), MVVMSample.StringTable.StringAt10660Len34(), MVVMSample.StringTable.StringAt15490Len18(),
                MVVMSample.StringTable.StringAt15144Len22(), MVVMSample.StringTable.StringAt14448Len22(), MVVMSample.StringTable.StringAt14030Len24(), MVVMSample.StringTable.StringAt8536Len22(), MVVMSample.StringTable.StringAt8078Len26(),
                MVVMSample.StringTable.StringAt7572Len20(), MVVMSample.StringTable.StringAt7238Len28(), MVVMSample.StringTable.StringAt7238Len22(), MVVMSample.StringTable.StringAt6382Len28(), MVVMSample.StringTable.StringAt5924Len28(),
                MVVMSample.StringTable.StringAt5448Len40(), MVVMSample.StringTable.StringAt3458Len44() };

                    // Culture-sensitive sort of the png copy.
                    System.Array.Sort(png);
                    // 192 + 1 = 193 into ComboboxpngLhs.
                    ComboboxpngLhs = png.Count() + 1;

                    // d runs from 0 to 191.
                    for (int d = 0; d < png.Length; d++)
                    {
                        // The view receives each sorted entry.
                        ExportListView.Items.Add(png[d]);
                        // ExportListViewpng gets the same entries.
                        ExportListViewpng.Add(png[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt1316Len8())
            {
                // gif branch, matched by StringAt1316Len8(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the gif pair.
                if (ComboboxgifLhs == ComboboxgifRhs)
                {
                    // Eight entries. Compared with the Emf array it drops StringAt15508Len22 and
                    // adds StringAt3308Len16 and StringAt9662Len20, both of which also appear in
                    // the jpg list.
                    var gif = new[] { MVVMSample.StringTable.StringAt178Len10(), MVVMSample.StringTable.StringAt1164Len12(), MVVMSample.StringTable.StringAt878Len40(), MVVMSample.StringTable.StringAt32Len36(),
                MVVMSample.StringTable.StringAt3308Len16(), MVVMSample.StringTable.StringAt15124Len20(), MVVMSample.StringTable.StringAt14480Len20(), MVVMSample.StringTable.StringAt9662Len20() };

                    // Sorts the eight entries.
                    System.Array.Sort(gif);
                    // Stores 8 + 1 = 9 in ComboboxgifLhs.
                    ComboboxgifLhs = gif.Count() + 1;

                    // d runs from 0 to 7.
                    for (int d = 0; d < gif.Length; d++)
                    {
                        ExportListView.Items.Add(gif[d]);
                        // ExportListViewgif receives the same entries.
                        ExportListViewgif.Add(gif[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt1156Len8())
            {

                // Bmp branch, matched by StringAt1156Len8(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the bmp pair.
                if (ComboboxbmpLhs == ComboboxbmpRhs)
                {
                    // The same seven calls as the Emf, Wmf and Ico arrays.
                    var Bmp = new[] { MVVMSample.StringTable.StringAt178Len10(), MVVMSample.StringTable.StringAt1164Len12(), MVVMSample.StringTable.StringAt878Len40(),
                        MVVMSample.StringTable.StringAt32Len36(), MVVMSample.StringTable.StringAt15508Len22(), MVVMSample.StringTable.StringAt15124Len20(),
                        MVVMSample.StringTable.StringAt14480Len20() };

                    // Culture-sensitive in-place sort.
                    System.Array.Sort(Bmp);
                    // 7 + 1 = 8 into ComboboxbmpLhs.
                    ComboboxbmpLhs = Bmp.Count() + 1;

                    for (int d = 0; d < Bmp.Length; d++)
                    {
                        // Fills the view with seven sorted entries.
                        ExportListView.Items.Add(Bmp[d]);
                        // ExportListViewbmp gets the same entries.
                        ExportListViewbmp.Add(Bmp[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt204Len8())
            {

                // eml branch, matched by StringAt204Len8(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the eml pair.
                if (ComboboxemlLhs == ComboboxemlRhs)
                {
                    // Forty-three entries: eight rows of five and a final row of three. The msg
                    // and oft arrays share many of these calls, but each of the three lists has
                    // entries the others lack; for example, eml has StringAt3242Len16 where msg
                    // and oft have StringAt3604Len8.
                    var eml = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(), MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt9376Len12(),
                        MVVMSample.StringTable.StringAt3772Len30(), MVVMSample.StringTable.StringAt3242Len16(), MVVMSample.StringTable.StringAt12684Len14(), MVVMSample.StringTable.StringAt12450Len24(), MVVMSample.StringTable.StringAt2278Len22(),
                        MVVMSample.StringTable.StringAt9862Len30(), MVVMSample.StringTable.StringAt6184Len16(), MVVMSample.StringTable.StringAt5876Len16(), MVVMSample.StringTable.StringAt642Len26(), MVVMSample.StringTable.StringAt68Len24(),
                        MVVMSample.StringTable.StringAt9084Len18(), MVVMSample.StringTable.StringAt8812Len24(), MVVMSample.StringTable.StringAt14840Len16(), MVVMSample.StringTable.StringAt14324Len20(), MVVMSample.StringTable.StringAt10558Len28(),
                        MVVMSample.StringTable.StringAt14878Len36(), MVVMSample.StringTable.StringAt12856Len22(), MVVMSample.StringTable.StringAt6108Len22(), MVVMSample.StringTable.StringAt918Len20(), MVVMSample.StringTable.StringAt11806Len22(),
                        MVVMSample.StringTable.StringAt9198Len28(), MVVMSample.StringTable.StringAt1220Len8(), MVVMSample.StringTable.StringAt10260Len16(), MVVMSample.StringTable.StringAt9972Len22(), MVVMSample.StringTable.StringAt9704Len26(),
                        MVVMSample.StringTable.StringAt7190Len30(), MVVMSample.StringTable.StringAt13226Len22(), MVVMSample.StringTable.StringAt12912Len28(), MVVMSample.StringTable.StringAt14826Len14(), MVVMSample.StringTable.StringAt840Len14(),
                        MVVMSample.StringTable.StringAt7286Len24(), MVVMSample.StringTable.StringAt4600Len30(), MVVMSample.StringTable.StringAt10694Len16(), MVVMSample.StringTable.StringAt10224Len16(), MVVMSample.StringTable.StringAt7592Len36(),
                        MVVMSample.StringTable.StringAt2562Len30(), MVVMSample.StringTable.StringAt4562Len22(), MVVMSample.StringTable.StringAt1534Len22() };

                    // Sorts the 43 entries.
                    System.Array.Sort(eml);
                    // Stores 43 + 1 = 44 in ComboboxemlLhs.
                    ComboboxemlLhs = eml.Count() + 1;

                    // d runs from 0 to 42.
                    for (int d = 0; d < eml.Length; d++)
                    {
                        ExportListView.Items.Add(eml[d]);
                        // ExportListVieweml collects the same 43 entries.
                        ExportListVieweml.Add(eml[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt118Len8())
            {
                // msg branch, matched by StringAt118Len8(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the msg pair.
                if (ComboboxmsgLhs == ComboboxmsgRhs)
                {
                    // Thirty-seven entries: seven rows of five and a final row of two. The last
                    // two calls, StringAt142Len28 and StringAt12618Len32, also end the oft array
                    // but do not appear in the eml array.
                    var msg = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(), MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt9376Len12(),
                        MVVMSample.StringTable.StringAt3772Len30(), MVVMSample.StringTable.StringAt3604Len8(), MVVMSample.StringTable.StringAt12684Len14(), MVVMSample.StringTable.StringAt2278Len22(), MVVMSample.StringTable.StringAt9862Len30(),
                        MVVMSample.StringTable.StringAt6184Len16(), MVVMSample.StringTable.StringAt5876Len16(), MVVMSample.StringTable.StringAt68Len24(), MVVMSample.StringTable.StringAt14324Len20(), MVVMSample.StringTable.StringAt10558Len28(),
                        MVVMSample.StringTable.StringAt14878Len36(), MVVMSample.StringTable.StringAt12856Len22(), MVVMSample.StringTable.StringAt6108Len22(), MVVMSample.StringTable.StringAt3430Len12(), MVVMSample.StringTable.StringAt11806Len22(),
                        MVVMSample.StringTable.StringAt9198Len28(), MVVMSample.StringTable.StringAt1220Len8(), MVVMSample.StringTable.StringAt13656Len34(), MVVMSample.StringTable.StringAt7006Len38(), MVVMSample.StringTable.StringAt15276Len38(),
                        MVVMSample.StringTable.StringAt5734Len54(), MVVMSample.StringTable.StringAt7190Len30(), MVVMSample.StringTable.StringAt13226Len22(), MVVMSample.StringTable.StringAt12912Len28(), MVVMSample.StringTable.StringAt14826Len14(),
                        MVVMSample.StringTable.StringAt840Len14(), MVVMSample.StringTable.StringAt7592Len36(), MVVMSample.StringTable.StringAt2562Len30(), MVVMSample.StringTable.StringAt4562Len22(), MVVMSample.StringTable.StringAt1534Len22(),
                        MVVMSample.StringTable.StringAt142Len28(), MVVMSample.StringTable.StringAt12618Len32() };

                    // Sorts the 37 entries.
                    System.Array.Sort(msg);
                    // 37 + 1 = 38 into ComboboxmsgLhs.
                    ComboboxmsgLhs = msg.Count() + 1;

                    // d runs from 0 to 36.
                    for (int d = 0; d < msg.Length; d++)
                    {
                        ExportListView.Items.Add(msg[d]);
                        // ExportListViewmsg receives the same entries.
                        ExportListViewmsg.Add(msg[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt5670Len8())
            {

                // pps branch, matched by StringAt5670Len8(). StringAt5670Len10() matches the ppsx
                // branch further down; they are different calls, and each match is exact. The view
                // is emptied first.
                ExportListView.Items.Clear();
                // Gate on the pps pair.
                if (ComboboxppsLhs == ComboboxppsRhs)
                {
                    // Fifteen entries, the common base that the Xls-family arrays extend by one
                    // call and the Ppt-family arrays extend by three. The ppsx array is identical
                    // to this one.
                    var pps = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(),
                        MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt4036Len24(), MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt10012Len18(), MVVMSample.StringTable.StringAt11172Len24(),
                        MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt3508Len28(), MVVMSample.StringTable.StringAt2910Len32(), MVVMSample.StringTable.StringAt6344Len16(), MVVMSample.StringTable.StringAt12824Len16() };

                    // Sorts the fifteen entries.
                    System.Array.Sort(pps);
                    // Stores 15 + 1 = 16 in ComboboxppsLhs.
                    ComboboxppsLhs = pps.Count() + 1;

                    // d runs from 0 to 14.
                    for (int d = 0; d < pps.Length; d++)
                    {
                        ExportListView.Items.Add(pps[d]);
                        // ExportListViewpps gets the same entries.
                        ExportListViewpps.Add(pps[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt15998Len8())
            {

                // oft branch, matched by StringAt15998Len8(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the oft pair.
                if (ComboboxoftLhs == ComboboxoftRhs)
                {
                    // Forty entries in eight full rows of five. The list mixes calls found in the
                    // eml array (such as StringAt642Len26 and StringAt9084Len18) with calls found
                    // in the msg array (such as StringAt3604Len8 and StringAt3430Len12).
                    var oft = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(), MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt9376Len12(),
                        MVVMSample.StringTable.StringAt3772Len30(), MVVMSample.StringTable.StringAt3604Len8(), MVVMSample.StringTable.StringAt12684Len14(), MVVMSample.StringTable.StringAt12450Len24(), MVVMSample.StringTable.StringAt2278Len22(),
                        MVVMSample.StringTable.StringAt9862Len30(), MVVMSample.StringTable.StringAt6184Len16(), MVVMSample.StringTable.StringAt5876Len16(), MVVMSample.StringTable.StringAt642Len26(), MVVMSample.StringTable.StringAt68Len24(),
                        MVVMSample.StringTable.StringAt9084Len18(), MVVMSample.StringTable.StringAt8812Len24(), MVVMSample.StringTable.StringAt14324Len20(), MVVMSample.StringTable.StringAt10558Len28(), MVVMSample.StringTable.StringAt14878Len36(),
                        MVVMSample.StringTable.StringAt12856Len22(), MVVMSample.StringTable.StringAt6108Len22(), MVVMSample.StringTable.StringAt918Len20(), MVVMSample.StringTable.StringAt3430Len12(), MVVMSample.StringTable.StringAt11806Len22(),
                        MVVMSample.StringTable.StringAt9198Len28(), MVVMSample.StringTable.StringAt1220Len8(), MVVMSample.StringTable.StringAt10260Len16(), MVVMSample.StringTable.StringAt9972Len22(), MVVMSample.StringTable.StringAt7190Len30(),
                        MVVMSample.StringTable.StringAt13226Len22(), MVVMSample.StringTable.StringAt12912Len28(), MVVMSample.StringTable.StringAt14826Len14(), MVVMSample.StringTable.StringAt840Len14(), MVVMSample.StringTable.StringAt7592Len36(),
                        MVVMSample.StringTable.StringAt2562Len30(), MVVMSample.StringTable.StringAt4562Len22(), MVVMSample.StringTable.StringAt1534Len22(), MVVMSample.StringTable.StringAt142Len28(), MVVMSample.StringTable.StringAt12618Len32() };

                    // Sorts the 40 entries.
                    System.Array.Sort(oft);
                    // 40 + 1 = 41 into ComboboxoftLhs.
                    ComboboxoftLhs = oft.Count() + 1;

                    // d runs from 0 to 39.
                    for (int d = 0; d < oft.Length; d++)
                    {
                        ExportListView.Items.Add(oft[d]);
                        // ExportListViewoft receives the same entries.
                        ExportListViewoft.Add(oft[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt2012Len8())
            {

                // Psd branch, matched by StringAt2012Len8(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the psd pair.
                if (ComboboxpsdLhs == ComboboxpsdRhs)
                {
                    // Fourteen entries. The list includes the first four calls of the Emf array
                    // and StringAt14480Len20, and it ends with the same three calls that end the
                    // ai array.
                    var Psd = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(), MVVMSample.StringTable.StringAt13832Len16(),
                        MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt178Len10(), MVVMSample.StringTable.StringAt1164Len12(), MVVMSample.StringTable.StringAt878Len40(), MVVMSample.StringTable.StringAt32Len36(),
                        MVVMSample.StringTable.StringAt14480Len20(), MVVMSample.StringTable.StringAt15322Len22(), MVVMSample.StringTable.StringAt5624Len24(), MVVMSample.StringTable.StringAt9908Len32() };

                    // Sorts the fourteen entries.
                    System.Array.Sort(Psd);
                    // Stores 14 + 1 = 15 in ComboboxpsdLhs.
                    ComboboxpsdLhs = Psd.Count() + 1;

                    // d runs from 0 to 13.
                    for (int d = 0; d < Psd.Length; d++)
                    {
                        ExportListView.Items.Add(Psd[d]);
                        // ExportListViewpsd gets the same entries.
                        ExportListViewpsd.Add(Psd[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt1934Len6())
            {

                // ai branch, matched by StringAt1934Len6(), the only key call here with length 6;
                // the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the ai pair.
                if (ComboboxaiLhs == ComboboxaiRhs)
                {
                    // Nine entries, ending with StringAt15322Len22, StringAt5624Len24 and
                    // StringAt9908Len32, as the Psd array does.
                    var ai = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(), MVVMSample.StringTable.StringAt13832Len16(),
                        MVVMSample.StringTable.StringAt6864Len24(), MVVMSample.StringTable.StringAt15322Len22(), MVVMSample.StringTable.StringAt5624Len24(), MVVMSample.StringTable.StringAt9908Len32() };

                    // Sorts the nine entries.
                    System.Array.Sort(ai);
                    // 9 + 1 = 10 into ComboboxaiLhs.
                    ComboboxaiLhs = ai.Count() + 1;

                    // d runs from 0 to 8.
                    for (int d = 0; d < ai.Length; d++)
                    {
                        ExportListView.Items.Add(ai[d]);
                        // ExportListViewai receives the same entries.
                        ExportListViewai.Add(ai[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt5050Len10())
            {

                // Potx branch, matched by StringAt5050Len10(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the potx pair.
                if (ComboboxpotxLhs == ComboboxpotxRhs)
                {
                    // The same eighteen calls as the Ppt and Pptx arrays.
                    var Potx = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(),
                        MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt4036Len24(), MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt10012Len18(), MVVMSample.StringTable.StringAt11172Len24(),
                        MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt3508Len28(), MVVMSample.StringTable.StringAt2910Len32(), MVVMSample.StringTable.StringAt6344Len16(), MVVMSample.StringTable.StringAt12824Len16(),
                        MVVMSample.StringTable.StringAt2992Len20(), MVVMSample.StringTable.StringAt2604Len36(), MVVMSample.StringTable.StringAt11078Len38() };
                    // Sorts the eighteen entries.
                    System.Array.Sort(Potx);
                    // 18 + 1 = 19 into ComboboxpotxLhs.
                    ComboboxpotxLhs = Potx.Count() + 1;

                    // d runs from 0 to 17.
                    for (int d = 0; d < Potx.Length; d++)
                    {
                        ExportListView.Items.Add(Potx[d]);
                        // ExportListViewpotx gets the same entries.
                        ExportListViewpotx.Add(Potx[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt13098Len10())
            {

                // Dotx branch, matched by StringAt13098Len10(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the dotx pair.
                if (ComboboxdotxLhs == ComboboxdotxRhs)
                {
                    // The same twenty-five calls as the Doc array.
                    var Dotx = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(),
                        MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt4036Len24(), MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt10012Len18(), MVVMSample.StringTable.StringAt11172Len24(),
                        MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt3508Len28(), MVVMSample.StringTable.StringAt1326Len18(), MVVMSample.StringTable.StringAt960Len28(), MVVMSample.StringTable.StringAt7628Len48(),
                        MVVMSample.StringTable.StringAt2910Len32(), MVVMSample.StringTable.StringAt6344Len16(), MVVMSample.StringTable.StringAt6130Len30(), MVVMSample.StringTable.StringAt2358Len18(), MVVMSample.StringTable.StringAt5226Len14(),
                        MVVMSample.StringTable.StringAt13108Len18(), MVVMSample.StringTable.StringAt12824Len16(), MVVMSample.StringTable.StringAt4112Len14(), MVVMSample.StringTable.StringAt12344Len28(), MVVMSample.StringTable.StringAt6830Len18() };

                    // Sorts the 25 entries.
                    System.Array.Sort(Dotx);
                    // 25 + 1 = 26 into ComboboxdotxLhs.
                    ComboboxdotxLhs = Dotx.Count() + 1;

                    // d runs from 0 to 24.
                    for (int d = 0; d < Dotx.Length; d++)
                    {
                        ExportListView.Items.Add(Dotx[d]);
                        // ExportListViewdotx receives the same entries.
                        ExportListViewdotx.Add(Dotx[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt5670Len10())
            {

                // ppsx branch, matched by StringAt5670Len10(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the ppsx pair, independent of the pps pair.
                if (ComboboxppsxLhs == ComboboxppsxRhs)
                {
                    // The same fifteen calls as the pps array.
                    var ppsx = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(),
                        MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt4036Len24(), MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt10012Len18(), MVVMSample.StringTable.StringAt11172Len24(),
                        MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt3508Len28(), MVVMSample.StringTable.StringAt2910Len32(), MVVMSample.StringTable.StringAt6344Len16(), MVVMSample.StringTable.StringAt12824Len16() };

                    // Sorts the fifteen entries.
                    System.Array.Sort(ppsx);
                    // 15 + 1 = 16 into ComboboxppsxLhs.
                    ComboboxppsxLhs = ppsx.Count() + 1;

                    // d runs from 0 to 14.
                    for (int d = 0; d < ppsx.Length; d++)
                    {
                        ExportListView.Items.Add(ppsx[d]);
                        // ExportListViewppsx gets the same entries.
                        ExportListViewppsx.Add(ppsx[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt4738Len10())
            {

                // Xltx branch, matched by StringAt4738Len10(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the xltx pair.
                if (ComboboxxltxLhs == ComboboxxltxRhs)
                {
                    // The same sixteen calls as the Xls array.
                    var Xltx = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(),
                        MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt4036Len24(), MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt10012Len18(), MVVMSample.StringTable.StringAt11172Len24(),
                        MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt3508Len28(), MVVMSample.StringTable.StringAt2910Len32(), MVVMSample.StringTable.StringAt6344Len16(), MVVMSample.StringTable.StringAt12824Len16(),
                        MVVMSample.StringTable.StringAt6130Len30() };

                    // Sorts the sixteen entries.
                    System.Array.Sort(Xltx);
                    // 16 + 1 = 17 into ComboboxxltxLhs.
                    ComboboxxltxLhs = Xltx.Count() + 1;

                    // d runs from 0 to 15.
                    for (int d = 0; d < Xltx.Length; d++)
                    {
                        ExportListView.Items.Add(Xltx[d]);
                        // ExportListViewxltx receives the same entries.
                        ExportListViewxltx.Add(Xltx[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt126Len8())
            {

                // Pot branch, matched by StringAt126Len8(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the pot pair.
                if (ComboboxpotLhs == ComboboxpotRhs)
                {
                    // The same eighteen calls as the Ppt array.
                    var Pot = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(),
                        MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt4036Len24(), MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt10012Len18(), MVVMSample.StringTable.StringAt11172Len24(),
                        MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt3508Len28(), MVVMSample.StringTable.StringAt2910Len32(), MVVMSample.StringTable.StringAt6344Len16(), MVVMSample.StringTable.StringAt12824Len16(),
                        MVVMSample.StringTable.StringAt2992Len20(), MVVMSample.StringTable.StringAt2604Len36(), MVVMSample.StringTable.StringAt11078Len38() };

                    // Sorts the eighteen entries.
                    System.Array.Sort(Pot);
                    // 18 + 1 = 19 into ComboboxpotLhs.
                    ComboboxpotLhs = Pot.Count() + 1;

                    // d runs from 0 to 17.
                    for (int d = 0; d < Pot.Length; d++)
                    {
                        ExportListView.Items.Add(Pot[d]);
                        // ExportListViewpot gets the same entries.
                        ExportListViewpot.Add(Pot[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt3874Len8())
            {

                // Dot branch, matched by StringAt3874Len8(). StringAt3874Len10() matches the Dotm
                // branch below; the two calls differ in length, and the comparison is exact, so
                // they do not collide. The view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the dot pair.
                if (ComboboxdotLhs == ComboboxdotRhs)
                {
                    // The same twenty-five calls as the Doc array.
                    var Dot = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(),
                        MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt4036Len24(), MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt10012Len18(), MVVMSample.StringTable.StringAt11172Len24(),
                        MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt3508Len28(), MVVMSample.StringTable.StringAt1326Len18(), MVVMSample.StringTable.StringAt960Len28(), MVVMSample.StringTable.StringAt7628Len48(),
                        MVVMSample.StringTable.StringAt2910Len32(), MVVMSample.StringTable.StringAt6344Len16(), MVVMSample.StringTable.StringAt6130Len30(), MVVMSample.StringTable.StringAt2358Len18(), MVVMSample.StringTable.StringAt5226Len14(),
                        MVVMSample.StringTable.StringAt13108Len18(), MVVMSample.StringTable.StringAt12824Len16(), MVVMSample.StringTable.StringAt4112Len14(), MVVMSample.StringTable.StringAt12344Len28(), MVVMSample.StringTable.StringAt6830Len18() };

                    // Sorts the 25 entries.
                    System.Array.Sort(Dot);
                    // 25 + 1 = 26 into ComboboxdotLhs.
                    ComboboxdotLhs = Dot.Count() + 1;

                    // d runs from 0 to 24.
                    for (int d = 0; d < Dot.Length; d++)
                    {
                        ExportListView.Items.Add(Dot[d]);
                        // ExportListViewdot receives the same entries.
                        ExportListViewdot.Add(Dot[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt3874Len10())
            {

                // Dotm branch, matched by StringAt3874Len10(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the dotm pair.
                if (ComboboxdotmLhs == ComboboxdotmRhs)
                {
                    // The same twenty-five calls as the Doc array.
                    var Dotm = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(),
                        MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt4036Len24(), MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt10012Len18(), MVVMSample.StringTable.StringAt11172Len24(),
                        MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt3508Len28(), MVVMSample.StringTable.StringAt1326Len18(), MVVMSample.StringTable.StringAt960Len28(), MVVMSample.StringTable.StringAt7628Len48(),
                        MVVMSample.StringTable.StringAt2910Len32(), MVVMSample.StringTable.StringAt6344Len16(), MVVMSample.StringTable.StringAt6130Len30(), MVVMSample.StringTable.StringAt2358Len18(), MVVMSample.StringTable.StringAt5226Len14(),
                        MVVMSample.StringTable.StringAt13108Len18(), MVVMSample.StringTable.StringAt12824Len16(), MVVMSample.StringTable.StringAt4112Len14(), MVVMSample.StringTable.StringAt12344Len28(), MVVMSample.StringTable.StringAt6830Len18() };

                    // Sorts the 25 entries.
                    System.Array.Sort(Dotm);
                    // 25 + 1 = 26 into ComboboxdotmLhs.
                    ComboboxdotmLhs = Dotm.Count() + 1;

                    // d runs from 0 to 24.
                    for (int d = 0; d < Dotm.Length; d++)
                    {
                        ExportListView.Items.Add(Dotm[d]);
                        // ExportListViewdotm gets the same entries.
                        ExportListViewdotm.Add(Dotm[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt4060Len10())
            {

                // Docm branch, matched by StringAt4060Len10(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the docm pair.
                if (ComboboxdocmLhs == ComboboxdocmRhs)
                {
                    // The same twenty-five calls as the Doc array, the sixth branch to use this
                    // list.
                    var Docm = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(),
                        MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt4036Len24(), MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt10012Len18(), MVVMSample.StringTable.StringAt11172Len24(),
                        MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt3508Len28(), MVVMSample.StringTable.StringAt1326Len18(), MVVMSample.StringTable.StringAt960Len28(), MVVMSample.StringTable.StringAt7628Len48(),
                        MVVMSample.StringTable.StringAt2910Len32(), MVVMSample.StringTable.StringAt6344Len16(), MVVMSample.StringTable.StringAt6130Len30(), MVVMSample.StringTable.StringAt2358Len18(), MVVMSample.StringTable.StringAt5226Len14(),
                        MVVMSample.StringTable.StringAt13108Len18(), MVVMSample.StringTable.StringAt12824Len16(), MVVMSample.StringTable.StringAt4112Len14(), MVVMSample.StringTable.StringAt12344Len28(), MVVMSample.StringTable.StringAt6830Len18() };

                    // Sorts the 25 entries.
                    System.Array.Sort(Docm);
                    // 25 + 1 = 26 into ComboboxdocmLhs.
                    ComboboxdocmLhs = Docm.Count() + 1;

                    // d runs from 0 to 24.
                    for (int d = 0; d < Docm.Length; d++)
                    {
                        ExportListView.Items.Add(Docm[d]);
                        // ExportListViewdocm receives the same entries.
                        ExportListViewdocm.Add(Docm[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt14470Len10())
            {

                // Xlsm branch, matched by StringAt14470Len10(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the xlsm pair.
                if (ComboboxxlsmLhs == ComboboxxlsmRhs)
                {
                    // The same sixteen calls as the Xls array.
                    var Xlsm = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(),
                        MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt4036Len24(), MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt10012Len18(), MVVMSample.StringTable.StringAt11172Len24(),
                        MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt3508Len28(), MVVMSample.StringTable.StringAt2910Len32(), MVVMSample.StringTable.StringAt6344Len16(), MVVMSample.StringTable.StringAt12824Len16(),
                        MVVMSample.StringTable.StringAt6130Len30() };

                    // Sorts the sixteen entries.
                    System.Array.Sort(Xlsm);
                    // 16 + 1 = 17 into ComboboxxlsmLhs.
                    ComboboxxlsmLhs = Xlsm.Count() + 1;

                    // d runs from 0 to 15.
                    for (int d = 0; d < Xlsm.Length; d++)
                    {
                        ExportListView.Items.Add(Xlsm[d]);
                        // ExportListViewxlsm gets the same entries.
                        ExportListViewxlsm.Add(Xlsm[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt3594Len10())
            {

                // Xlsb branch, matched by StringAt3594Len10(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the xlsb pair.
                if (ComboboxxlsbLhs == ComboboxxlsbRhs)
                {
                    // The same sixteen calls as the Xls array.
                    var Xlsb = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(),
                        MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt4036Len24(), MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt10012Len18(), MVVMSample.StringTable.StringAt11172Len24(),
                        MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt3508Len28(), MVVMSample.StringTable.StringAt2910Len32(), MVVMSample.StringTable.StringAt6344Len16(), MVVMSample.StringTable.StringAt12824Len16(),
                        MVVMSample.StringTable.StringAt6130Len30() };

                    // Sorts the sixteen entries.
                    System.Array.Sort(Xlsb);
                    // 16 + 1 = 17 into ComboboxxlsbLhs.
                    ComboboxxlsbLhs = Xlsb.Count() + 1;

                    // d runs from 0 to 15.
                    for (int d = 0; d < Xlsb.Length; d++)
                    {
                        ExportListView.Items.Add(Xlsb[d]);
                        // ExportListViewxlsb receives the same entries.
                        ExportListViewxlsb.Add(Xlsb[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt4552Len10())
            {

                // Xltm branch, matched by StringAt4552Len10(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the xltm pair.
                if (ComboboxxltmLhs == ComboboxxltmRhs)
                {
                    // The same sixteen calls as the Xls array, the sixth branch to use this list.
                    var Xltm = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt12940Len16(),
                        MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt4036Len24(), MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt10012Len18(), MVVMSample.StringTable.StringAt11172Len24(),
                        MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt3508Len28(), MVVMSample.StringTable.StringAt2910Len32(), MVVMSample.StringTable.StringAt6344Len16(), MVVMSample.StringTable.StringAt12824Len16(),
                        MVVMSample.StringTable.StringAt6130Len30() };

                    // Sorts the sixteen entries.
                    System.Array.Sort(Xltm);
                    // 16 + 1 = 17 into ComboboxxltmLhs.
                    ComboboxxltmLhs = Xltm.Count() + 1;

                    // d runs from 0 to 15.
                    for (int d = 0; d < Xltm.Length; d++)
                    {
                        ExportListView.Items.Add(Xltm[d]);
                        // ExportListViewxltm gets the same entries.
                        ExportListViewxltm.Add(Xltm[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt15874Len8())
            {

                // URL branch, matched by StringAt15874Len8(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the url pair.
                if (ComboboxurlLhs == ComboboxurlRhs)
                {
                    // Seven entries, none of which appears in any other array in this method.
                    var URL = new[] { MVVMSample.StringTable.StringAt13816Len6(), MVVMSample.StringTable.StringAt10050Len16(), MVVMSample.StringTable.StringAt13192Len18(), MVVMSample.StringTable.StringAt5680Len12(),
                        MVVMSample.StringTable.StringAt1126Len14(), MVVMSample.StringTable.StringAt5060Len22(), MVVMSample.StringTable.StringAt12132Len26() };

                    // Sorts the seven entries.
                    System.Array.Sort(URL);
                    // 7 + 1 = 8 into ComboboxurlLhs.
                    ComboboxurlLhs = URL.Count() + 1;

                    // d runs from 0 to 6.
                    for (int d = 0; d < URL.Length; d++)
                    {
                        ExportListView.Items.Add(URL[d]);
                        // ExportListViewurl receives the same entries.
                        ExportListViewurl.Add(URL[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt15778Len8())
            {

                // Mht branch, matched by StringAt15778Len8(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the mht pair.
                if (ComboboxmhtLhs == ComboboxmhtRhs)
                {
                    // Ten entries. The list uses StringAt2278Len8, a different call from the
                    // StringAt2278Len22 used in the eml, msg and oft arrays, so the two add
                    // different entries even though they share a starting number.
                    var Mht = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt13832Len16(), MVVMSample.StringTable.StringAt2278Len8(),
                        MVVMSample.StringTable.StringAt1220Len8(), MVVMSample.StringTable.StringAt11320Len22(), MVVMSample.StringTable.StringAt15882Len22(), MVVMSample.StringTable.StringAt10240Len20(), MVVMSample.StringTable.StringAt9892Len16() };

                    // Sorts the ten entries.
                    System.Array.Sort(Mht);
                    // 10 + 1 = 11 into ComboboxmhtLhs.
                    ComboboxmhtLhs = Mht.Count() + 1;

                    // d runs from 0 to 9.
                    for (int d = 0; d < Mht.Length; d++)
                    {
                        ExportListView.Items.Add(Mht[d]);
                        // ExportListViewmht gets the same entries.
                        ExportListViewmht.Add(Mht[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt15458Len8())
            {

                // Zip branch, matched by StringAt15458Len8(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the zip pair.
                if (ComboboxzipLhs == ComboboxzipRhs)
                {
                    // Seven entries, the same seven calls as the Xps array.
                    var Zip = new[] { MVVMSample.StringTable.StringAt10096Len24(), MVVMSample.StringTable.StringAt13432Len18(), MVVMSample.StringTable.StringAt5608Len40(), MVVMSample.StringTable.StringAt4646Len32(),
                        MVVMSample.StringTable.StringAt3382Len28(), MVVMSample.StringTable.StringAt3378Len32(), MVVMSample.StringTable.StringAt10626Len34() };

                    // Sorts the seven entries.
                    System.Array.Sort(Zip);
                    // 7 + 1 = 8 into ComboboxzipLhs.
                    ComboboxzipLhs = Zip.Count() + 1;

                    // d runs from 0 to 6.
                    for (int d = 0; d < Zip.Length; d++)
                    {
                        ExportListView.Items.Add(Zip[d]);
                        // ExportListViewzip receives the same entries.
                        ExportListViewzip.Add(Zip[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt15552Len8())
            {

                // Xps branch, matched by StringAt15552Len8(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the xps pair, independent of the Zip pair.
                if (ComboboxxpsLhs == ComboboxxpsRhs)
                {
                    // The same seven calls as the Zip array.
                    var Xps = new[] { MVVMSample.StringTable.StringAt10096Len24(), MVVMSample.StringTable.StringAt13432Len18(), MVVMSample.StringTable.StringAt5608Len40(), MVVMSample.StringTable.StringAt4646Len32(),
                        MVVMSample.StringTable.StringAt3382Len28(), MVVMSample.StringTable.StringAt3378Len32(), MVVMSample.StringTable.StringAt10626Len34() };

                    // Sorts the seven entries.
                    System.Array.Sort(Xps);
                    // 7 + 1 = 8 into ComboboxxpsLhs.
                    ComboboxxpsLhs = Xps.Count() + 1;

                    // d runs from 0 to 6.
                    for (int d = 0; d < Xps.Length; d++)
                    {
                        ExportListView.Items.Add(Xps[d]);
                        // ExportListViewxps gets the same entries.
                        ExportListViewxps.Add(Xps[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt12408Len8())
            {

                // Odg branch, matched by StringAt12408Len8(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the odg pair.
                if (ComboboxodgLhs == ComboboxodgRhs)
                {
                    // Thirteen entries. The first five calls match the first five of the Odt, Odp,
                    // Ods and Ott arrays and of the pdf array; the last eight are used only here.
                    var Odg = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt13832Len16(),
                        MVVMSample.StringTable.StringAt9784Len16(), MVVMSample.StringTable.StringAt5838Len20(), MVVMSample.StringTable.StringAt9102Len30(), MVVMSample.StringTable.StringAt4802Len22(), MVVMSample.StringTable.StringAt4280Len22(),
                        MVVMSample.StringTable.StringAt3502Len34(), MVVMSample.StringTable.StringAt11116Len18(), MVVMSample.StringTable.StringAt2904Len38() };

                    // Sorts the thirteen entries, so the five shared entries and the eight
                    // specific ones are interleaved by their text.
                    System.Array.Sort(Odg);
                    // Stores 13 + 1 = 14 in ComboboxodgLhs.
                    ComboboxodgLhs = Odg.Count() + 1;

                    // d runs from 0 to 12.
                    for (int d = 0; d < Odg.Length; d++)
                    {
                        ExportListView.Items.Add(Odg[d]);
                        // ExportListViewodg receives the same entries.
                        ExportListViewodg.Add(Odg[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt3108Len8())
            {

                // Odt branch, matched by StringAt3108Len8(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the odt pair.
                if (ComboboxodtLhs == ComboboxodtRhs)
                {
                    // Thirteen entries: the same first five calls as the Odg array, followed by
                    // eight calls used only in this list.
                    var Odt = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt13832Len16(),
                        MVVMSample.StringTable.StringAt2334Len16(), MVVMSample.StringTable.StringAt1974Len20(), MVVMSample.StringTable.StringAt1198Len30(), MVVMSample.StringTable.StringAt4994Len22(), MVVMSample.StringTable.StringAt4530Len22(),
                        MVVMSample.StringTable.StringAt4002Len34(), MVVMSample.StringTable.StringAt10920Len18(), MVVMSample.StringTable.StringAt14216Len38() };

                    // Sorts the thirteen entries.
                    System.Array.Sort(Odt);
                    // 13 + 1 = 14 into ComboboxodtLhs.
                    ComboboxodtLhs = Odt.Count() + 1;

                    // d runs from 0 to 12.
                    for (int d = 0; d < Odt.Length; d++)
                    {
                        ExportListView.Items.Add(Odt[d]);
                        // ExportListViewodt gets the same entries.
                        ExportListViewodt.Add(Odt[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt12238Len8())
            {

                // Odp branch, matched by StringAt12238Len8(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the odp pair.
                if (ComboboxodpLhs == ComboboxodpRhs)
                {
                    // Thirteen entries: the shared first five, then eight calls used only in this
                    // list.
                    var Odp = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt13832Len16(),
                        MVVMSample.StringTable.StringAt14308Len16(), MVVMSample.StringTable.StringAt14054Len20(), MVVMSample.StringTable.StringAt2490Len30(), MVVMSample.StringTable.StringAt8422Len22(), MVVMSample.StringTable.StringAt610Len22(),
                        MVVMSample.StringTable.StringAt12416Len34(), MVVMSample.StringTable.StringAt8042Len18(), MVVMSample.StringTable.StringAt11342Len38() };

                    // Sorts the thirteen entries.
                    System.Array.Sort(Odp);
                    // 13 + 1 = 14 into ComboboxodpLhs.
                    ComboboxodpLhs = Odp.Count() + 1;

                    // d runs from 0 to 12.
                    for (int d = 0; d < Odp.Length; d++)
                    {
                        ExportListView.Items.Add(Odp[d]);
                        // ExportListViewodp receives the same entries.
                        ExportListViewodp.Add(Odp[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt2874Len8())
            {

                // Ods branch, matched by StringAt2874Len8(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the ods pair.
                if (ComboboxodsLhs == ComboboxodsRhs)
                {
                    // Thirteen entries: the shared first five, then eight calls used only in this
                    // list.
                    var Ods = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt13832Len16(),
                        MVVMSample.StringTable.StringAt10510Len16(), MVVMSample.StringTable.StringAt13988Len20(), MVVMSample.StringTable.StringAt5108Len30(), MVVMSample.StringTable.StringAt9276Len22(), MVVMSample.StringTable.StringAt11048Len22(),
                        MVVMSample.StringTable.StringAt12262Len34(), MVVMSample.StringTable.StringAt11754Len18(), MVVMSample.StringTable.StringAt11134Len38() };

                    // Sorts the thirteen entries.
                    System.Array.Sort(Ods);
                    // 13 + 1 = 14 into ComboboxodsLhs.
                    ComboboxodsLhs = Ods.Count() + 1;

                    // d runs from 0 to 12.
                    for (int d = 0; d < Ods.Length; d++)
                    {
                        ExportListView.Items.Add(Ods[d]);
                        // ExportListViewods gets the same entries.
                        ExportListViewods.Add(Ods[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt5296Len8())
            {
                // Ott branch, matched by StringAt5296Len8(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the ott pair.
                if (ComboboxottLhs == ComboboxottRhs)
                {
                    // Thirteen entries: the shared first five, then eight calls used only in this
                    // list.
                    var Ott = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt13832Len16(),
                        MVVMSample.StringTable.StringAt5298Len16(), MVVMSample.StringTable.StringAt4840Len20(), MVVMSample.StringTable.StringAt6314Len30(), MVVMSample.StringTable.StringAt8998Len22(), MVVMSample.StringTable.StringAt12322Len22(),
                        MVVMSample.StringTable.StringAt5016Len34(), MVVMSample.StringTable.StringAt4142Len18(), MVVMSample.StringTable.StringAt14108Len38() };

                    // Sorts the thirteen entries.
                    System.Array.Sort(Ott);
                    // 13 + 1 = 14 into ComboboxottLhs.
                    ComboboxottLhs = Ott.Count() + 1;

                    // d runs from 0 to 12.
                    for (int d = 0; d < Ott.Length; d++)
                    {
                        ExportListView.Items.Add(Ott[d]);
                        // ExportListViewott receives the same entries.
                        ExportListViewott.Add(Ott[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt2592Len8())
            {

                // Vsd branch, matched by StringAt2592Len8(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the vsd pair.
                if (ComboboxvsdLhs == ComboboxvsdRhs)
                {
                    // Eleven entries, the same eleven calls as the Vss array. All of them except
                    // StringAt3218Len24 also appear in the Doc array.
                    var Vsd = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt13832Len16(),
                        MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt3218Len24(), MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt12824Len16(), MVVMSample.StringTable.StringAt5226Len14(),
                        MVVMSample.StringTable.StringAt3508Len28() };

                    // Sorts the eleven entries.
                    System.Array.Sort(Vsd);
                    // Stores 11 + 1 = 12 in ComboboxvsdLhs.
                    ComboboxvsdLhs = Vsd.Count() + 1;

                    // d runs from 0 to 10.
                    for (int d = 0; d < Vsd.Length; d++)
                    {
                        ExportListView.Items.Add(Vsd[d]);
                        // ExportListViewvsd gets the same entries.
                        ExportListViewvsd.Add(Vsd[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt11196Len8())
            {

                // Vss branch, matched by StringAt11196Len8(); the view is emptied first.
                ExportListView.Items.Clear();
                // Gate on the vss pair, independent of the Vsd pair.
                if (ComboboxvssLhs == ComboboxvssRhs)
                {
                    // The same eleven calls as the Vsd array.
                    var Vss = new[] { MVVMSample.StringTable.StringAt7988Len10(), MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt6266Len14(), MVVMSample.StringTable.StringAt12698Len16(), MVVMSample.StringTable.StringAt13832Len16(),
                        MVVMSample.StringTable.StringAt10848Len30(), MVVMSample.StringTable.StringAt3218Len24(), MVVMSample.StringTable.StringAt9368Len20(), MVVMSample.StringTable.StringAt12824Len16(), MVVMSample.StringTable.StringAt5226Len14(),
                        MVVMSample.StringTable.StringAt3508Len28() };

                    // Sorts the eleven entries.
                    System.Array.Sort(Vss);
                    // 11 + 1 = 12 into ComboboxvssLhs.
                    ComboboxvssLhs = Vss.Count() + 1;

                    // d runs from 0 to 10.
                    for (int d = 0; d < Vss.Length; d++)
                    {
                        ExportListView.Items.Add(Vss[d]);
                        // ExportListViewvss receives the same entries.
                        ExportListViewvss.Add(Vss[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else if (SelectedComboBox == MVVMSample.StringTable.StringAt1024Len12())
            {
                // Folder branch, the last one tested, matched by StringAt1024Len12(); the view is
                // emptied first.
                ExportListView.Items.Clear();
                // Gate on the folder pair.
                if (ComboboxfolderLhs == ComboboxfolderRhs)
                {
                    // Seven entries. StringAt9376Len12, StringAt13480Len14 and StringAt616Len16
                    // also appear in the General array; the other four are used only here.
                    var Folder = new[] { MVVMSample.StringTable.StringAt9376Len12(), MVVMSample.StringTable.StringAt160Len8(), MVVMSample.StringTable.StringAt134Len8(), MVVMSample.StringTable.StringAt2478Len12(),
                        MVVMSample.StringTable.StringAt13480Len14(), MVVMSample.StringTable.StringAt616Len16(), MVVMSample.StringTable.StringAt8836Len28() };

                    // Sorts the seven entries.
                    System.Array.Sort(Folder);
                    // 7 + 1 = 8 into ComboboxfolderLhs.
                    ComboboxfolderLhs = Folder.Count() + 1;

                    // d runs from 0 to 6.
                    for (int d = 0; d < Folder.Length; d++)
                    {
                        ExportListView.Items.Add(Folder[d]);
                        // ExportListViewfolder gets the same entries.
                        ExportListViewfolder.Add(Folder[d]);
                    }
                }
                else
                {
                    // Closed gate: ExportListViewMatch fills the view.
                    ExportListViewMatch();
                }
            }
            else
            {
                // Reached only when no branch matched. Items is not cleared on this path, so the
                // view keeps what it showed for the previous selection, and no gate field or side
                // collection changes. MessageBox.Show is modal, so the statement after this branch
                // runs only once the box is closed.
                MessageBox.Show(MVVMSample.StringTable.StringAt5174Len16(), MVVMSample.StringTable.MessageCaption());
            }
            // Runs after every path, including the unmatched one. After a fresh build, this
            // selects the entry that comes first in the culture-sensitive sort order. After
            // ExportListViewMatch, it selects whatever that call placed first, and after the
            // message box it selects the first of the entries left from the previous selection.
            ExportListView.SelectedIndex = 0;


        }
    }
}
