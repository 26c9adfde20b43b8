/*
 * Fills a WPF page's ExportListView with property names for the value currently chosen in the
 * combobox. ComboboxContinue reads that value as a string and tests it against a long chain of
 * StringTable members, first match winning. Each matching branch clears the view and checks its
 * own pair of Lhs/Rhs integer fields. While the pair is equal, the branch builds a fixed array of
 * StringTable names, sorts it, stores the array length plus one in the Lhs field, and copies the
 * names into the view and into that branch's own ExportListView… collection; otherwise it calls
 * ExportListViewMatch. A value that matches no branch only shows a message box, and every path
 * ends by selecting the first row of the view.
 */
#region Assemblies
using System;
using MVVMSample;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
#endregion



namespace Pelvera.FSMetaX
{
	/// <summary>
	/// Interaction logic for FSMetaXRequiredFileProperties.xaml
	/// </summary>
	public partial class FSMetaXRequiredFileProperties : Page
	{
		/// <summary>
		/// Fills the export list with the properties of the selected file type.
		/// </summary>
		public void ComboboxContinue()
		{
			// SelectedValue is turned into text with ToString, so the branches below compare its
			// string form. When nothing is selected, SelectedValue is null and this call throws a
			// NullReferenceException before any branch runs. The text is kept in the
			// SelectedComboBox member rather than a local, so the last choice stays readable by
			// other members of the page after this method returns.
			SelectedComboBox = combobox.SelectedValue.ToString();

			// Each test uses string ==, which is an ordinal, case-sensitive comparison, so only an
			// exact match opens a branch and the first matching branch wins. Every branch below
			// follows the same clear, guard, build-or-match sequence, so a change to how one value
			// is handled normally has to be made in each of the others as well.
			if (SelectedComboBox == StringTable.Ң())
			{
				// Clearing happens before the guard, so the view is empty both when the list is
				// rebuilt below and when ExportListViewMatch runs on the other path. Without it,
				// names from the previously chosen value would stay mixed in with this one's.
				ExportListView.Items.Clear();

				// ComboboxGeneralLhs and ComboboxGeneralRhs act as a build-once switch. Equality
				// lets the fixed list be built, and the assignment after the sort moves Lhs to the
				// array length plus one, so a later visit takes the ExportListViewMatch path
				// unless Rhs happens to hold that new value.
				if (ComboboxGeneralLhs == ComboboxGeneralRhs)
				{
					// Eight StringTable names make up this list. Their order in the initializer
					// does not matter, because the array is sorted before anything is displayed.
					string[] direcArray = {
						StringTable.StringAt9376Len12(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt13480Len14(),
						StringTable.StringAt13126Len28(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt616Len16(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt7988Len10()
						};

					// Array.Sort on a string array uses the default comparer, which compares with
					// the current culture. The rows therefore appear in that culture's
					// alphabetical order rather than in declaration or code-point order, and the
					// same order reaches both collections filled below.
					Array.Sort(direcArray);
					// Count() is the LINQ extension and equals Length for an array. Worked
					// example: eight entries give ComboboxGeneralLhs the value 9. Unless
					// ComboboxGeneralRhs is also 9, the guard is false on the next selection of
					// this value.
					ComboboxGeneralLhs = direcArray.Count() + 1;
					// Iterating by index over the sorted array keeps ExportListView and
					// ExportListViewGeneral in identical order, entry for entry, at the moment
					// they are built.
					for (var i = 0; i < direcArray.Length; i++)
					{
						// Rows go straight into the Items collection. WPF throws
						// InvalidOperationException if Items is modified while ItemsSource is set,
						// so the view must not be bound through ItemsSource when this runs.
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewGeneral receives the same sorted names, giving a per-value
						// record that survives the Items.Clear calls which empty the view on every
						// selection.
						ExportListViewGeneral.Add(direcArray[i]);
					}
				}
				else
				{
					// Reached once Lhs and Rhs differ, for example after the list above was built.
					// The view was emptied just before the guard, so whatever it shows now comes
					// only from ExportListViewMatch.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.ң())
			{
				// Same sequence for the value equal to StringTable.ң(), driven by ComboboxDocLhs
				// and ComboboxDocRhs and recording into ExportListViewdoc.
				ExportListView.Items.Clear();

				if (ComboboxDocLhs == ComboboxDocRhs)
				{
					// Fifteen names. The ComboboxppsLhs and ComboboxppsxLhs branches declare the
					// same fifteen in the same order. The ExportListViewxls-style and
					// ExportListViewppt-style lists start with these fifteen and append more, so
					// editing one copy without the others makes these values list different names.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt4036Len24(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt11172Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt3508Len28(),
						StringTable.StringAt2910Len32(),
						StringTable.StringAt6344Len16(),
						StringTable.StringAt12824Len16()
						};

					// Sorting in every branch, rather than relying on the literal order, lets an
					// entry be inserted anywhere in the initializer without disturbing the
					// alphabetical display.
					Array.Sort(direcArray);
					// Fifteen entries give ComboboxDocLhs the value 16. The guard then stays
					// closed for as long as ComboboxDocRhs is not 16.
					ComboboxDocLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewdoc is written only while the guard is open, so it holds
						// the list as first built for this value, in sorted order.
						ExportListViewdoc.Add(direcArray[i]);
					}
				}
				else
				{
					// A repeat visit arrives here with an empty view, and the displayed rows come
					// only from ExportListViewMatch.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.Ү())
			{
				// Branch for StringTable.Ү(), using ComboboxXlsLhs and ComboboxXlsRhs. It differs
				// from the ExportListViewdoc case only in its array and its target collection.
				ExportListView.Items.Clear();

				if (ComboboxXlsLhs == ComboboxXlsRhs)
				{
					// Sixteen names: the fifteen of the ExportListViewdoc list followed by
					// StringAt6130Len30. The ComboboxxlsxLhs, ComboboxxltxLhs, ComboboxxlsmLhs,
					// ComboboxxlsbLhs and ComboboxxltmLhs branches declare this identical array,
					// so an edit here alone makes their lists differ.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt4036Len24(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt11172Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt3508Len28(),
						StringTable.StringAt2910Len32(),
						StringTable.StringAt6344Len16(),
						StringTable.StringAt12824Len16(),
						StringTable.StringAt6130Len30()};

					// Sorting is needed here too, because StringAt6130Len30 is appended last and
					// need not belong last alphabetically.
					Array.Sort(direcArray);
					// Sixteen entries set ComboboxXlsLhs to 17, closing the guard unless
					// ComboboxXlsRhs is 17.
					ComboboxXlsLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewxls gets its own copy of the sorted sixteen names, in view
						// order.
						ExportListViewxls.Add(direcArray[i]);
					}
				}
				else
				{
					// The view is already empty, so only ExportListViewMatch decides what appears
					// for this value on repeat visits.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.ү())
			{
				// Branch for StringTable.ү(), a different member from StringTable.Ү() above, with
				// its own pair ComboboxxlsxLhs and ComboboxxlsxRhs. Each value therefore builds
				// its list independently, even though the arrays are identical.
				ExportListView.Items.Clear();

				if (ComboboxxlsxLhs == ComboboxxlsxRhs)
				{
					// Same sixteen names as the ComboboxXlsLhs branch, in the same order.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt4036Len24(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt11172Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt3508Len28(),
						StringTable.StringAt2910Len32(),
						StringTable.StringAt6344Len16(),
						StringTable.StringAt12824Len16(),
						StringTable.StringAt6130Len30()};

					Array.Sort(direcArray);
					// Sixteen entries again give 17, this time stored in ComboboxxlsxLhs. The
					// ComboboxXlsLhs field is untouched, so building one of the two lists leaves
					// the other's guard as it was.
					ComboboxxlsxLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// The names go into ExportListViewxlsx, a separate collection from
						// ExportListViewxls despite identical content.
						ExportListViewxlsx.Add(direcArray[i]);
					}
				}
				else
				{
					// Repeat visits for this value use ExportListViewMatch against an emptied
					// view.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.Ұ())
			{
				// Branch for StringTable.Ұ(), using ComboboxpptLhs and ComboboxpptRhs and filling
				// ExportListViewppt.
				ExportListView.Items.Clear();

				if (ComboboxpptLhs == ComboboxpptRhs)
				{
					// Eighteen names: the fifteen of the ExportListViewdoc list followed by
					// StringAt2992Len20, StringAt2604Len36 and StringAt11078Len38. The
					// ComboboxpptxLhs, ComboboxpotxLhs and ComboboxpotLhs branches repeat this
					// exact array.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt4036Len24(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt11172Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt3508Len28(),
						StringTable.StringAt2910Len32(),
						StringTable.StringAt6344Len16(),
						StringTable.StringAt12824Len16(),
						StringTable.StringAt2992Len20(),
						StringTable.StringAt2604Len36(),
						StringTable.StringAt11078Len38()};

					// The three appended names are merged into alphabetical position by this sort
					// rather than staying at the end.
					Array.Sort(direcArray);
					// Eighteen entries set ComboboxpptLhs to 19.
					ComboboxpptLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewppt mirrors the eighteen sorted rows just added to the
						// view.
						ExportListViewppt.Add(direcArray[i]);
					}
				}
				else
				{
					// Taken once ComboboxpptLhs and ComboboxpptRhs differ, with the view already
					// cleared.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.ұ())
			{
				// Branch for StringTable.ұ(), with its own pair ComboboxpptxLhs and
				// ComboboxpptxRhs.
				ExportListView.Items.Clear();

				if (ComboboxpptxLhs == ComboboxpptxRhs)
				{
					// Identical eighteen-name array to the ComboboxpptLhs branch.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt4036Len24(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt11172Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt3508Len28(),
						StringTable.StringAt2910Len32(),
						StringTable.StringAt6344Len16(),
						StringTable.StringAt12824Len16(),
						StringTable.StringAt2992Len20(),
						StringTable.StringAt2604Len36(),
						StringTable.StringAt11078Len38()};

					Array.Sort(direcArray);
					// Eighteen entries give ComboboxpptxLhs the value 19.
					ComboboxpptxLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewpptx receives the sorted eighteen names.
						ExportListViewpptx.Add(direcArray[i]);
					}
				}
				else
				{
					// Repeat visits rely on ExportListViewMatch.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.Ҳ())
			{
				// Branch for StringTable.Ҳ(), driven by ComboboxemfLhs and ComboboxemfRhs.
				ExportListView.Items.Clear();

				if (ComboboxemfLhs == ComboboxemfRhs)
				{
					// Seven names, none of them shared with the fifteen-name ExportListViewdoc
					// list. The ComboboxwmfLhs, ComboboxicoLhs and ComboboxbmpLhs branches use the
					// same seven. The ComboboxgifLhs branch swaps StringAt15508Len22 for
					// StringAt3308Len16 and adds StringAt9662Len20.
					string[] direcArray = {
						StringTable.StringAt178Len10(),
						StringTable.StringAt1164Len12(),
						StringTable.StringAt878Len40(),
						StringTable.StringAt32Len36(),
						StringTable.StringAt15508Len22(),
						StringTable.StringAt15124Len20(),
						StringTable.StringAt14480Len20()};

					// The seven names are sorted before display, like every other list.
					Array.Sort(direcArray);
					// Seven entries set ComboboxemfLhs to 8.
					ComboboxemfLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewemf gets the sorted seven.
						ExportListViewemf.Add(direcArray[i]);
					}
				}
				else
				{
					// Once the guard is closed, ExportListViewMatch fills the emptied view.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.ҳ())
			{
				// Branch for StringTable.ҳ(), using ComboboxwmfLhs and ComboboxwmfRhs.
				ExportListView.Items.Clear();

				if (ComboboxwmfLhs == ComboboxwmfRhs)
				{
					// Same seven names as the ComboboxemfLhs branch.
					string[] direcArray = {
						StringTable.StringAt178Len10(),
						StringTable.StringAt1164Len12(),
						StringTable.StringAt878Len40(),
						StringTable.StringAt32Len36(),
						StringTable.StringAt15508Len22(),
						StringTable.StringAt15124Len20(),
						StringTable.StringAt14480Len20()};

					Array.Sort(direcArray);
					// Seven entries give ComboboxwmfLhs the value 8.
					ComboboxwmfLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewwmf holds this value's copy of the sorted names.
						ExportListViewwmf.Add(direcArray[i]);
					}
				}
				else
				{
					// Repeat visits go through ExportListViewMatch.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.һ())
			{
				// Branch for StringTable.һ(), using ComboboxdocxLhs and ComboboxdocxRhs and
				// filling ExportListViewdocx.
				ExportListView.Items.Clear();

				// While the pair is equal, the twenty-five-name list below is built; after that,
				// this value is handled by ExportListViewMatch.
				if (ComboboxdocxLhs == ComboboxdocxRhs)
				{
					// Same twenty-five document entries as the related macro and template types.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt4036Len24(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt11172Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt3508Len28(),
						StringTable.StringAt1326Len18(),
						StringTable.StringAt960Len28(),
						StringTable.StringAt7628Len48(),
						StringTable.StringAt2910Len32(),
						StringTable.StringAt6344Len16(),
						StringTable.StringAt6130Len30(),
						StringTable.StringAt2358Len18(),
						StringTable.StringAt5226Len14(),
						StringTable.StringAt13108Len18(),
						StringTable.StringAt12824Len16(),
						StringTable.StringAt4112Len14(),
						StringTable.StringAt12344Len28(),
						StringTable.StringAt6830Len18()};

					// Sorting puts the twenty-five names into culture-aware alphabetical order for
					// display.
					Array.Sort(direcArray);
					// Twenty-five entries set ComboboxdocxLhs to 26.
					ComboboxdocxLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewdocx receives the sorted twenty-five names in view order.
						ExportListViewdocx.Add(direcArray[i]);
					}
				}
				else
				{
					// With the guard closed, the emptied view is filled by ExportListViewMatch.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.Ҹ())
			{
				// Branch for StringTable.Ҹ(), with the pair ComboboxicoLhs and ComboboxicoRhs.
				ExportListView.Items.Clear();

				// Equality lets the seven-name list be built once for this value.
				if (ComboboxicoLhs == ComboboxicoRhs)
				{
					// Same seven names as the ComboboxemfLhs branch.
					string[] direcArray = {
						StringTable.StringAt178Len10(),
						StringTable.StringAt1164Len12(),
						StringTable.StringAt878Len40(),
						StringTable.StringAt32Len36(),
						StringTable.StringAt15508Len22(),
						StringTable.StringAt15124Len20(),
						StringTable.StringAt14480Len20()};

					Array.Sort(direcArray);
					// Seven entries give ComboboxicoLhs the value 8.
					ComboboxicoLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewico gets the sorted seven.
						ExportListViewico.Add(direcArray[i]);
					}
				}
				else
				{
					// Later visits use ExportListViewMatch.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.ҹ())
			{
				// Branch for StringTable.ҹ(), driven by ComboboxwmaLhs and ComboboxwmaRhs.
				ExportListView.Items.Clear();

				if (ComboboxwmaLhs == ComboboxwmaRhs)
				{
					// Nine names. The ComboboxwmvLhs branch uses the identical nine, and the
					// Comboboxmp3Lhs list shares six of its seven entries with these.
					string[] direcArray = {
						StringTable.StringAt9376Len12(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt7988Len10(),
						StringTable.StringAt14098Len10(),
						StringTable.StringAt13934Len18(),
						StringTable.StringAt13620Len10(),
						StringTable.StringAt13248Len12(),
						StringTable.StringAt12846Len10(),
						StringTable.StringAt12904Len8()};

					// The sort places the nine names alphabetically before they are shown.
					Array.Sort(direcArray);
					// Nine entries set ComboboxwmaLhs to 10.
					ComboboxwmaLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewwma mirrors the nine sorted rows.
						ExportListViewwma.Add(direcArray[i]);
					}
				}
				else
				{
					// Repeat visits are filled by ExportListViewMatch.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.Һ())
			{
				// Branch for StringTable.Һ(), with ComboboxwmvLhs and ComboboxwmvRhs.
				ExportListView.Items.Clear();

				if (ComboboxwmvLhs == ComboboxwmvRhs)
				{
					// Same nine names as the ComboboxwmaLhs branch.
					string[] direcArray = {
						StringTable.StringAt9376Len12(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt7988Len10(),
						StringTable.StringAt14098Len10(),
						StringTable.StringAt13934Len18(),
						StringTable.StringAt13620Len10(),
						StringTable.StringAt13248Len12(),
						StringTable.StringAt12846Len10(),
						StringTable.StringAt12904Len8()};

					Array.Sort(direcArray);
					// Nine entries give ComboboxwmvLhs the value 10.
					ComboboxwmvLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewwmv gets the sorted nine.
						ExportListViewwmv.Add(direcArray[i]);
					}
				}
				else
				{
					// Once the guard closes, ExportListViewMatch fills the emptied view.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.Ә())
			{
				// Branch for StringTable.Ә(), using Comboboxmp3Lhs and Comboboxmp3Rhs.
				ExportListView.Items.Clear();

				if (Comboboxmp3Lhs == Comboboxmp3Rhs)
				{
					// Seven names. Unlike the ComboboxwmaLhs list, this one has StringAt13832Len16
					// and lacks StringAt12698Len16, StringAt13934Len18 and StringAt13248Len12.
					string[] direcArray = {
						StringTable.StringAt9376Len12(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt7988Len10(),
						StringTable.StringAt14098Len10(),
						StringTable.StringAt13620Len10(),
						StringTable.StringAt12846Len10(),
						StringTable.StringAt12904Len8()};

					Array.Sort(direcArray);
					// Seven entries set Comboboxmp3Lhs to 8.
					Comboboxmp3Lhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewmp3 holds the sorted seven.
						ExportListViewmp3.Add(direcArray[i]);
					}
				}
				else
				{
					// Repeat visits rely on ExportListViewMatch.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.ә())
			{
				// Branch for StringTable.ә(), driven by ComboboxpdfLhs and ComboboxpdfRhs.
				ExportListView.Items.Clear();

				if (ComboboxpdfLhs == ComboboxpdfRhs)
				{
					// Twenty-three names. The first five match entries at the head of the
					// ExportListViewdoc list, and StringAt10012Len18 is also shared with it; the
					// rest are used by no other branch in this method.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt12758Len18(),
						StringTable.StringAt12474Len16(),
						StringTable.StringAt12218Len20(),
						StringTable.StringAt11926Len22(),
						StringTable.StringAt11300Len20(),
						StringTable.StringAt10938Len30(),
						StringTable.StringAt10066Len30(),
						StringTable.StringAt9682Len22(),
						StringTable.StringAt9256Len20(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt1296Len20(),
						StringTable.StringAt8654Len18(),
						StringTable.StringAt8254Len20(),
						StringTable.StringAt7892Len16(),
						StringTable.StringAt7514Len30(),
						StringTable.StringAt7058Len16(),
						StringTable.StringAt6848Len16(),
						StringTable.StringAt6410Len24()};

					Array.Sort(direcArray);
					// Twenty-three entries give ComboboxpdfLhs the value 24.
					ComboboxpdfLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewpdf receives the sorted twenty-three names.
						ExportListViewpdf.Add(direcArray[i]);
					}
				}
				else
				{
					// With the guard closed, ExportListViewMatch supplies the rows.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.Ө())
			{
				// Branch for StringTable.Ө(), using ComboboxjpgLhs and ComboboxjpgRhs; it carries
				// by far the largest list.
				ExportListView.Items.Clear();

				if (ComboboxjpgLhs == ComboboxjpgRhs)
				{
					// One hundred ninety-two names. The ComboboxtifLhs and ComboboxpngLhs branches
					// repeat this array entry for entry. Several members share the same offset
					// with different lengths, such as StringAt2378Len20, StringAt2378Len40 and
					// StringAt2378Len50; each is a separate call and contributes its own row.
					string[] direcArray = {
						StringTable.StringAt9376Len12(),
						StringTable.StringAt2960Len32(),
						StringTable.StringAt5648Len22(),
						StringTable.StringAt5148Len26(),
						StringTable.StringAt5390Len22(),
						StringTable.StringAt4084Len22(),
						StringTable.StringAt3612Len28(),
						StringTable.StringAt3186Len32(),
						StringTable.StringAt9908Len32(),
						StringTable.StringAt13934Len18(),
						StringTable.StringAt1994Len18(),
						StringTable.StringAt1694Len24(),
						StringTable.StringAt8894Len24(),
						StringTable.StringAt8498Len38(),
						StringTable.StringAt7830Len22(),
						StringTable.StringAt7310Len14(),
						StringTable.StringAt15466Len24(),
						StringTable.StringAt14856Len22(),
						StringTable.StringAt5902Len22(),
						StringTable.StringAt13450Len30(),
						StringTable.StringAt13260Len32(),
						StringTable.StringAt12808Len16(),
						StringTable.StringAt12542Len10(),
						StringTable.StringAt4070Len14(),
						StringTable.StringAt6758Len20(),
						StringTable.StringAt2378Len20(),
						StringTable.StringAt11228Len34(),
						StringTable.StringAt2378Len50(),
						StringTable.StringAt2378Len40(),
						StringTable.StringAt4646Len22(),
						StringTable.StringAt8558Len34(),
						StringTable.StringAt7978Len20(),
						StringTable.StringAt15442Len16(),
						StringTable.StringAt7266Len12(),
						StringTable.StringAt2970Len22(),
						StringTable.StringAt14074Len24(),
						StringTable.StringAt6266Len30(),
						StringTable.StringAt5804Len24(),
						StringTable.StringAt5314Len20(),
						StringTable.StringAt4860Len22(),
						StringTable.StringAt11964Len30(),
						StringTable.StringAt3848Len26(),
						StringTable.StringAt3308Len16(),
						StringTable.StringAt3046Len30(),
						StringTable.StringAt1344Len24(),
						StringTable.StringAt9242Len14(),
						StringTable.StringAt1826Len24(),
						StringTable.StringAt1368Len42(),
						StringTable.StringAt590Len20(),
						StringTable.StringAt92Len26(),
						StringTable.StringAt6962Len16(),
						StringTable.StringAt13848Len40(),
						StringTable.StringAt13038Len14(),
						StringTable.StringAt14178Len14(),
						StringTable.StringAt13968Len20(),
						StringTable.StringAt5082Len26(),
						StringTable.StringAt13052Len28(),
						StringTable.StringAt12588Len30(),
						StringTable.StringAt12158Len30(),
						StringTable.StringAt11570Len40(),
						StringTable.StringAt10586Len40(),
						StringTable.StringAt9800Len46(),
						StringTable.StringAt9044Len40(),
						StringTable.StringAt6740Len38(),
						StringTable.StringAt7676Len60(),
						StringTable.StringAt6778Len52(),
						StringTable.StringAt12714Len44(),
						StringTable.StringAt12018Len38(),
						StringTable.StringAt4230Len26(),
						StringTable.StringAt3802Len46(),
						StringTable.StringAt2942Len50(),
						StringTable.StringAt2038Len42(),
						StringTable.StringAt1410Len36(),
						StringTable.StringAt714Len38(),
						StringTable.StringAt15956Len42(),
						StringTable.StringAt15402Len40(),
						StringTable.StringAt12056Len30(),
						StringTable.StringAt4678Len44(),
						StringTable.StringAt12956Len52(),
						StringTable.StringAt9388Len48(),
						StringTable.StringAt8592Len42(),
						StringTable.StringAt10176Len48(),
						StringTable.StringAt9462Len42(),
						StringTable.StringAt15560Len50(),
						StringTable.StringAt14398Len50(),
						StringTable.StringAt13548Len50(),
						StringTable.StringAt12650Len34(),
						StringTable.StringAt5692Len26(),
						StringTable.StringAt15166Len16(),
						StringTable.StringAt4788Len14(),
						StringTable.StringAt10878Len26(),
						StringTable.StringAt988Len32(),
						StringTable.StringAt3346Len32(),
						StringTable.StringAt2776Len34(),
						StringTable.StringAt2266Len12(),
						StringTable.StringAt1958Len16(),
						StringTable.StringAt14192Len24(),
						StringTable.StringAt7408Len30(),
						StringTable.StringAt668Len30(),
						StringTable.StringAt0Len32(),
						StringTable.StringAt15530Len22(),
						StringTable.StringAt11772Len18(),
						StringTable.StringAt14500Len32(),
						StringTable.StringAt14008Len22(),
						StringTable.StringAt3962Len22(),
						StringTable.StringAt9662Len20(),
						StringTable.StringAt3116Len20(),
						StringTable.StringAt2722Len20(),
						StringTable.StringAt2350Len28(),
						StringTable.StringAt11726Len28(),
						StringTable.StringAt11036Len12(),
						StringTable.StringAt1100Len26(),
						StringTable.StringAt9994Len18(),
						StringTable.StringAt9750Len18(),
						StringTable.StringAt9446Len16(),
						StringTable.StringAt9132Len48(),
						StringTable.StringAt14344Len54(),
						StringTable.StringAt7360Len48(),
						StringTable.StringAt12570Len18(),
						StringTable.StringAt12296Len26(),
						StringTable.StringAt11900Len26(),
						StringTable.StringAt5390Len42(),
						StringTable.StringAt10134Len42(),
						StringTable.StringAt15754Len24(),
						StringTable.StringAt9020Len24(),
						StringTable.StringAt2810Len38(),
						StringTable.StringAt8018Len24(),
						StringTable.StringAt1772Len30(),
						StringTable.StringAt1244Len26(),
						StringTable.StringAt12388Len20(),
						StringTable.StringAt170Len18(),
						StringTable.StringAt15904Len20(),
						StringTable.StringAt15650Len20(),
						StringTable.StringAt15344Len30(),
						StringTable.StringAt4462Len32(),
						StringTable.StringAt13916Len18(),
						StringTable.StringAt13602Len18(),
						StringTable.StringAt8724Len16(),
						StringTable.StringAt12878Len26(),
						StringTable.StringAt12490Len24(),
						StringTable.StringAt12104Len28(),
						StringTable.StringAt11544Len26(),
						StringTable.StringAt11006Len30(),
						StringTable.StringAt11498Len26(),
						StringTable.StringAt1616Len24(),
						StringTable.StringAt15374Len28(),
						StringTable.StringAt8876Len18(),
						StringTable.StringAt8634Len20(),
						StringTable.StringAt8172Len20(),
						StringTable.StringAt7868Len24(),
						StringTable.StringAt7336Len24(),
						StringTable.StringAt6978Len28(),
						StringTable.StringAt6434Len34(),
						StringTable.StringAt5952Len32(),
						StringTable.StringAt5362Len28(),
						StringTable.StringAt5368Len22(),
						StringTable.StringAt4256Len24(),
						StringTable.StringAt3884Len34(),
						StringTable.StringAt3258Len18(),
						StringTable.StringAt2858Len16(),
						StringTable.StringAt13210Len16(),
						StringTable.StringAt7544Len28(),
						StringTable.StringAt7112Len28(),
						StringTable.StringAt12006Len12(),
						StringTable.StringAt1176Len22(),
						StringTable.StringAt6024Len28(),
						StringTable.StringAt10408Len24(),
						StringTable.StringAt15686Len30(),
						StringTable.StringAt3934Len22(),
						StringTable.StringAt3934Len28(),
						StringTable.StringAt3324Len22(),
						StringTable.StringAt2882Len22(),
						StringTable.StringAt2546Len16(),
						StringTable.StringAt12840Len16(),
						StringTable.StringAt12552Len18(),
						StringTable.StringAt11524Len20(),
						StringTable.StringAt10526Len32(),
						StringTable.StringAt11204Len24(),
						StringTable.StringAt10660Len34(),
						StringTable.StringAt15490Len18(),
						StringTable.StringAt15144Len22(),
						StringTable.StringAt14448Len22(),
						StringTable.StringAt14030Len24(),
						StringTable.StringAt8536Len22(),
						StringTable.StringAt8078Len26(),
						StringTable.StringAt7572Len20(),
						StringTable.StringAt7238Len28(),
						StringTable.StringAt7238Len22(),
						StringTable.StringAt6382Len28(),
						StringTable.StringAt5924Len28(),
						StringTable.StringAt5448Len40(),
						StringTable.StringAt3458Len44()};

					// Sorting the 192 names gives the user an alphabetical list to search through.
					// The sort runs only when the guard is open, so its cost is not paid on repeat
					// visits.
					Array.Sort(direcArray);
					// One hundred ninety-two entries set ComboboxjpgLhs to 193.
					ComboboxjpgLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewjpg gets all 192 sorted names, in the same order as the
						// view.
						ExportListViewjpg.Add(direcArray[i]);
					}
				}
				else
				{
					// After the first build, this value is handled by ExportListViewMatch against
					// an emptied view.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.ө())
			{
				// Branch for StringTable.ө(), with ComboboxtifLhs and ComboboxtifRhs.
				ExportListView.Items.Clear();

				if (ComboboxtifLhs == ComboboxtifRhs)
				{
					// The same 192 names as the ComboboxjpgLhs branch.
					string[] direcArray = {
						StringTable.StringAt9376Len12(),
						StringTable.StringAt2960Len32(),
						StringTable.StringAt5648Len22(),
						StringTable.StringAt5148Len26(),
						StringTable.StringAt5390Len22(),
						StringTable.StringAt4084Len22(),
						StringTable.StringAt3612Len28(),
						StringTable.StringAt3186Len32(),
						StringTable.StringAt9908Len32(),
						StringTable.StringAt13934Len18(),
						StringTable.StringAt1994Len18(),
						StringTable.StringAt1694Len24(),
						StringTable.StringAt8894Len24(),
						StringTable.StringAt8498Len38(),
						StringTable.StringAt7830Len22(),
						StringTable.StringAt7310Len14(),
						StringTable.StringAt15466Len24(),
						StringTable.StringAt14856Len22(),
						StringTable.StringAt5902Len22(),
						StringTable.StringAt13450Len30(),
						StringTable.StringAt13260Len32(),
						StringTable.StringAt12808Len16(),
						StringTable.StringAt12542Len10(),
						StringTable.StringAt4070Len14(),
						StringTable.StringAt6758Len20(),
						StringTable.StringAt2378Len20(),
						StringTable.StringAt11228Len34(),
						StringTable.StringAt2378Len50(),
						StringTable.StringAt2378Len40(),
						StringTable.StringAt4646Len22(),
						StringTable.StringAt8558Len34(),
						StringTable.StringAt7978Len20(),
						StringTable.StringAt15442Len16(),
						StringTable.StringAt7266Len12(),
						StringTable.StringAt2970Len22(),
						StringTable.StringAt14074Len24(),
						StringTable.StringAt6266Len30(),
						StringTable.StringAt5804Len24(),
						StringTable.StringAt5314Len20(),
						StringTable.StringAt4860Len22(),
						StringTable.StringAt11964Len30(),
						StringTable.StringAt3848Len26(),
						StringTable.StringAt3308Len16(),
						StringTable.StringAt3046Len30(),
						StringTable.StringAt1344Len24(),
						StringTable.StringAt9242Len14(),
						StringTable.StringAt1826Len24(),
						StringTable.StringAt1368Len42(),
						StringTable.StringAt590Len20(),
						StringTable.StringAt92Len26(),
						StringTable.StringAt6962Len16(),
						StringTable.StringAt13848Len40(),
						StringTable.StringAt13038Len14(),
						StringTable.StringAt14178Len14(),
						StringTable.StringAt13968Len20(),
						StringTable.StringAt5082Len26(),
						StringTable.StringAt13052Len28(),
						StringTable.StringAt12588Len30(),
						StringTable.StringAt12158Len30(),
						StringTable.StringAt11570Len40(),
						StringTable.StringAt10586Len40(),
						StringTable.StringAt9800Len46(),
						StringTable.StringAt9044Len40(),
						StringTable.StringAt6740Len38(),
						StringTable.StringAt7676Len60(),
						StringTable.StringAt6778Len52(),
						StringTable.StringAt12714Len44(),
						StringTable.StringAt12018Len38(),
						StringTable.StringAt4230Len26(),
						StringTable.StringAt3802Len46(),
						StringTable.StringAt2942Len50(),
						StringTable.StringAt2038Len42(),
						StringTable.StringAt1410Len36(),
						StringTable.StringAt714Len38(),
						StringTable.StringAt15956Len42(),
						StringTable.StringAt15402Len40(),
						StringTable.StringAt12056Len30(),
						StringTable.StringAt4678Len44(),
						StringTable.StringAt12956Len52(),
						StringTable.StringAt9388Len48(),
						StringTable.StringAt8592Len42(),
						StringTable.StringAt10176Len48(),
						StringTable.StringAt9462Len42(),
						StringTable.StringAt15560Len50(),
						StringTable.StringAt14398Len50(),
						StringTable.StringAt13548Len50(),
						StringTable.StringAt12650Len34(),
						StringTable.StringAt5692Len26(),
						StringTable.StringAt15166Len16(),
						StringTable.StringAt4788Len14(),
						StringTable.StringAt10878Len26(),
						StringTable.StringAt988Len32(),
						StringTable.StringAt3346Len32(),
						StringTable.StringAt2776Len34(),
						StringTable.StringAt2266Len12(),
						StringTable.StringAt1958Len16(),
						StringTable.StringAt14192Len24(),
						StringTable.StringAt7408Len30(),
						StringTable.StringAt668Len30(),
						StringTable.StringAt0Len32(),
						StringTable.StringAt15530Len22(),
						StringTable.StringAt11772Len18(),
						StringTable.StringAt14500Len32(),
						StringTable.StringAt14008Len22(),
						StringTable.StringAt3962Len22(),
						StringTable.StringAt9662Len20(),
						StringTable.StringAt3116Len20(),
						StringTable.StringAt2722Len20(),
						StringTable.StringAt2350Len28(),
						StringTable.StringAt11726Len28(),
						StringTable.StringAt11036Len12(),
						StringTable.StringAt1100Len26(),
						StringTable.StringAt9994Len18(),
						StringTable.StringAt9750Len18(),
						StringTable.StringAt9446Len16(),
						StringTable.StringAt9132Len48(),
						StringTable.StringAt14344Len54(),
						StringTable.StringAt7360Len48(),
						StringTable.StringAt12570Len18(),
						StringTable.StringAt12296Len26(),
						StringTable.StringAt11900Len26(),
						StringTable.StringAt5390Len42(),
						StringTable.StringAt10134Len42(),
						StringTable.StringAt15754Len24(),
						StringTable.StringAt9020Len24(),
						StringTable.StringAt2810Len38(),
						StringTable.StringAt8018Len24(),
						StringTable.StringAt1772Len30(),
						StringTable.StringAt1244Len26(),
						StringTable.StringAt12388Len20(),
						StringTable.StringAt170Len18(),
						StringTable.StringAt15904Len20(),
						StringTable.StringAt15650Len20(),
						StringTable.StringAt15344Len30(),
						StringTable.StringAt4462Len32(),
						StringTable.StringAt13916Len18(),
						StringTable.StringAt13602Len18(),
						StringTable.StringAt8724Len16(),
						StringTable.StringAt12878Len26(),
						StringTable.StringAt12490Len24(),
						StringTable.StringAt12104Len28(),
						StringTable.StringAt11544Len26(),
						StringTable.StringAt11006Len30(),
						StringTable.StringAt11498Len26(),
						StringTable.StringAt1616Len24(),
						StringTable.StringAt15374Len28(),
						StringTable.StringAt8876Len18(),
						StringTable.StringAt8634Len20(),
						StringTable.StringAt8172Len20(),
						StringTable.StringAt7868Len24(),
						StringTable.StringAt7336Len24(),
						StringTable.StringAt6978Len28(),
						StringTable.StringAt6434Len34(),
						StringTable.StringAt5952Len32(),
						StringTable.StringAt5362Len28(),
						StringTable.StringAt5368Len22(),
						StringTable.StringAt4256Len24(),
						StringTable.StringAt3884Len34(),
						StringTable.StringAt3258Len18(),
						StringTable.StringAt2858Len16(),
						StringTable.StringAt13210Len16(),
						StringTable.StringAt7544Len28(),
						StringTable.StringAt7112Len28(),
						StringTable.StringAt12006Len12(),
						StringTable.StringAt1176Len22(),
						StringTable.StringAt6024Len28(),
						StringTable.StringAt10408Len24(),
						StringTable.StringAt15686Len30(),
						StringTable.StringAt3934Len22(),
						StringTable.StringAt3934Len28(),
						StringTable.StringAt3324Len22(),
						StringTable.StringAt2882Len22(),
						StringTable.StringAt2546Len16(),
						StringTable.StringAt12840Len16(),
						StringTable.StringAt12552Len18(),
						StringTable.StringAt11524Len20(),
						StringTable.StringAt10526Len32(),
						StringTable.StringAt11204Len24(),
						StringTable.StringAt10660Len34(),
						StringTable.StringAt15490Len18(),
						StringTable.StringAt15144Len22(),
						StringTable.StringAt14448Len22(),
						StringTable.StringAt14030Len24(),
						StringTable.StringAt8536Len22(),
						StringTable.StringAt8078Len26(),
						StringTable.StringAt7572Len20(),
						StringTable.StringAt7238Len28(),
						StringTable.StringAt7238Len22(),
						StringTable.StringAt6382Len28(),
						StringTable.StringAt5924Len28(),
						StringTable.StringAt5448Len40(),
						StringTable.StringAt3458Len44()};

					Array.Sort(direcArray);
					// One hundred ninety-two entries give ComboboxtifLhs the value 193,
					// independent of ComboboxjpgLhs.
					ComboboxtifLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewtif holds its own copy of the sorted list.
						ExportListViewtif.Add(direcArray[i]);
					}
				}
				else
				{
					// Repeat visits use ExportListViewMatch.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt1488Len8())
			{
				// Branch for the value returned by StringTable.StringAt1488Len8, using
				// ComboboxpngLhs and ComboboxpngRhs.
				ExportListView.Items.Clear();

				if (ComboboxpngLhs == ComboboxpngRhs)
				{
					// Identical 192-name array to the ComboboxjpgLhs and ComboboxtifLhs branches;
					// all three must be edited together to keep them listing the same names.
					string[] direcArray = {
						StringTable.StringAt9376Len12(),
						StringTable.StringAt2960Len32(),
						StringTable.StringAt5648Len22(),
						StringTable.StringAt5148Len26(),
						StringTable.StringAt5390Len22(),
						StringTable.StringAt4084Len22(),
						StringTable.StringAt3612Len28(),
						StringTable.StringAt3186Len32(),
						StringTable.StringAt9908Len32(),
						StringTable.StringAt13934Len18(),
						StringTable.StringAt1994Len18(),
						StringTable.StringAt1694Len24(),
						StringTable.StringAt8894Len24(),
						StringTable.StringAt8498Len38(),
						StringTable.StringAt7830Len22(),
						StringTable.StringAt7310Len14(),
						StringTable.StringAt15466Len24(),
						StringTable.StringAt14856Len22(),
						StringTable.StringAt5902Len22(),
						StringTable.StringAt13450Len30(),
						StringTable.StringAt13260Len32(),
						StringTable.StringAt12808Len16(),
						StringTable.StringAt12542Len10(),
						StringTable.StringAt4070Len14(),
						StringTable.StringAt6758Len20(),
						StringTable.StringAt2378Len20(),
						StringTable.StringAt11228Len34(),
						StringTable.StringAt2378Len50(),
						StringTable.StringAt2378Len40(),
						StringTable.StringAt4646Len22(),
						StringTable.StringAt8558Len34(),
						StringTable.StringAt7978Len20(),
						StringTable.StringAt15442Len16(),
						StringTable.StringAt7266Len12(),
						StringTable.StringAt2970Len22(),
						StringTable.StringAt14074Len24(),
						StringTable.StringAt6266Len30(),
						StringTable.StringAt5804Len24(),
						StringTable.StringAt5314Len20(),
						StringTable.StringAt4860Len22(),
						StringTable.StringAt11964Len30(),
						StringTable.StringAt3848Len26(),
						StringTable.StringAt3308Len16(),
						StringTable.StringAt3046Len30(),
						StringTable.StringAt1344Len24(),
						StringTable.StringAt9242Len14(),
						StringTable.StringAt1826Len24(),
						StringTable.StringAt1368Len42(),
						StringTable.StringAt590Len20(),
						StringTable.StringAt92Len26(),
						StringTable.StringAt6962Len16(),
						StringTable.StringAt13848Len40(),
						StringTable.StringAt13038Len14(),
						StringTable.StringAt14178Len14(),
						StringTable.StringAt13968Len20(),
						StringTable.StringAt5082Len26(),
						StringTable.StringAt13052Len28(),
						StringTable.StringAt12588Len30(),
						StringTable.StringAt12158Len30(),
						StringTable.StringAt11570Len40(),
						StringTable.StringAt10586Len40(),
						StringTable.StringAt9800Len46(),
						StringTable.StringAt9044Len40(),
						StringTable.StringAt6740Len38(),
						StringTable.StringAt7676Len60(),
						StringTable.StringAt6778Len52(),
						StringTable.StringAt12714Len44(),
						StringTable.StringAt12018Len38(),
						StringTable.StringAt4230Len26(),
						StringTable.StringAt3802Len46(),
						StringTable.StringAt2942Len50(),
						StringTable.StringAt2038Len42(),
						StringTable.StringAt1410Len36(),
						StringTable.StringAt714Len38(),
						StringTable.StringAt15956Len42(),
						StringTable.StringAt15402Len40(),
						StringTable.StringAt12056Len30(),
						StringTable.StringAt4678Len44(),
						StringTable.StringAt12956Len52(),
						StringTable.StringAt9388Len48(),
						StringTable.StringAt8592Len42(),
						StringTable.StringAt10176Len48(),
						StringTable.StringAt9462Len42(),
						StringTable.StringAt15560Len50(),
						StringTable.StringAt14398Len50(),
						StringTable.StringAt13548Len50(),
						StringTable.StringAt12650Len34(),
						StringTable.StringAt5692Len26(),
						StringTable.StringAt15166Len16(),
						StringTable.StringAt4788Len14(),
						StringTable.StringAt10878Len26(),
						StringTable.StringAt988Len32(),
						StringTable.StringAt3346Len32(),
						StringTable.StringAt2776Len34(),
						StringTable.StringAt2266Len12(),
						StringTable.StringAt1958Len16(),
						StringTable.StringAt14192Len24(),
						StringTable.StringAt7408Len30(),
						StringTable.StringAt668Len30(),
						StringTable.StringAt0Len32(),
						StringTable.StringAt15530Len22(),
						StringTable.StringAt11772Len18(),
						StringTable.StringAt14500Len32(),
						StringTable.StringAt14008Len22(),
						StringTable.StringAt3962Len22(),
						StringTable.StringAt9662Len20(),
						StringTable.StringAt3116Len20(),
						StringTable.StringAt2722Len20(),
						StringTable.StringAt2350Len28(),
						StringTable.StringAt11726Len28(),
						StringTable.StringAt11036Len12(),
						StringTable.StringAt1100Len26(),
						StringTable.StringAt9994Len18(),
						StringTable.StringAt9750Len18(),
						StringTable.StringAt9446Len16(),
						StringTable.StringAt9132Len48(),
						StringTable.StringAt14344Len54(),
						StringTable.StringAt7360Len48(),
						StringTable.StringAt12570Len18(),
						StringTable.StringAt12296Len26(),
						StringTable.StringAt11900Len26(),
						StringTable.StringAt5390Len42(),
						StringTable.StringAt10134Len42(),
						StringTable.StringAt15754Len24(),
						StringTable.StringAt9020Len24(),
						StringTable.StringAt2810Len38(),
						StringTable.StringAt8018Len24(),
						StringTable.StringAt1772Len30(),
						StringTable.StringAt1244Len26(),
						StringTable.StringAt12388Len20(),
						StringTable.StringAt170Len18(),
						StringTable.StringAt15904Len20(),
						StringTable.StringAt15650Len20(),
						StringTable.StringAt15344Len30(),
						StringTable.StringAt4462Len32(),
						StringTable.StringAt13916Len18(),
						StringTable.StringAt13602Len18(),
						StringTable.StringAt8724Len16(),
						StringTable.StringAt12878Len26(),
						StringTable.StringAt12490Len24(),
						StringTable.StringAt12104Len28(),
						StringTable.StringAt11544Len26(),
						StringTable.StringAt11006Len30(),
						StringTable.StringAt11498Len26(),
						StringTable.StringAt1616Len24(),
						StringTable.StringAt15374Len28(),
						StringTable.StringAt8876Len18(),
						StringTable.StringAt8634Len20(),
						StringTable.StringAt8172Len20(),
						StringTable.StringAt7868Len24(),
						StringTable.StringAt7336Len24(),
						StringTable.StringAt6978Len28(),
						StringTable.StringAt6434Len34(),
						StringTable.StringAt5952Len32(),
						StringTable.StringAt5362Len28(),
						StringTable.StringAt5368Len22(),
						StringTable.StringAt4256Len24(),
						StringTable.StringAt3884Len34(),
						StringTable.StringAt3258Len18(),
						StringTable.StringAt2858Len16(),
						StringTable.StringAt13210Len16(),
						StringTable.StringAt7544Len28(),
						StringTable.StringAt7112Len28(),
						StringTable.StringAt12006Len12(),
						StringTable.StringAt1176Len22(),
						StringTable.StringAt6024Len28(),
						StringTable.StringAt10408Len24(),
						StringTable.StringAt15686Len30(),
						StringTable.StringAt3934Len22(),
						StringTable.StringAt3934Len28(),
						StringTable.StringAt3324Len22(),
						StringTable.StringAt2882Len22(),
						StringTable.StringAt2546Len16(),
						StringTable.StringAt12840Len16(),
						StringTable.StringAt12552Len18(),
						StringTable.StringAt11524Len20(),
						StringTable.StringAt10526Len32(),
						StringTable.StringAt11204Len24(),
						StringTable.StringAt10660Len34(),
						StringTable.StringAt15490Len18(),
						StringTable.StringAt15144Len22(),
						StringTable.StringAt14448Len22(),
						StringTable.StringAt14030Len24(),
						StringTable.StringAt8536Len22(),
						StringTable.StringAt8078Len26(),
						StringTable.StringAt7572Len20(),
						StringTable.StringAt7238Len28(),
						StringTable.StringAt7238Len22(),
						StringTable.StringAt6382Len28(),
						StringTable.StringAt5924Len28(),
						StringTable.StringAt5448Len40(),
						StringTable.StringAt3458Len44()};

					Array.Sort(direcArray);
					// One hundred ninety-two entries set ComboboxpngLhs to 193.
					ComboboxpngLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewpng receives the sorted names.
						ExportListViewpng.Add(direcArray[i]);
					}
				}
				else
				{
					// Once the guard is closed, ExportListViewMatch fills the view.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt1316Len8())
			{
				// Branch for StringTable.StringAt1316Len8, driven by ComboboxgifLhs and
				// ComboboxgifRhs.
				ExportListView.Items.Clear();

				if (ComboboxgifLhs == ComboboxgifRhs)
				{
					// Eight names: the ComboboxemfLhs list with StringAt15508Len22 replaced by
					// StringAt3308Len16 and with StringAt9662Len20 added.
					string[] direcArray = {
						StringTable.StringAt178Len10(),
						StringTable.StringAt1164Len12(),
						StringTable.StringAt878Len40(),
						StringTable.StringAt32Len36(),
						StringTable.StringAt3308Len16(),
						StringTable.StringAt15124Len20(),
						StringTable.StringAt14480Len20(),
						StringTable.StringAt9662Len20()};

					Array.Sort(direcArray);
					// Eight entries give ComboboxgifLhs the value 9.
					ComboboxgifLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewgif gets the sorted eight.
						ExportListViewgif.Add(direcArray[i]);
					}
				}
				else
				{
					// Repeat visits go through ExportListViewMatch.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt1156Len8())
			{
				// Branch for StringTable.StringAt1156Len8, using ComboboxbmpLhs and
				// ComboboxbmpRhs.
				ExportListView.Items.Clear();

				if (ComboboxbmpLhs == ComboboxbmpRhs)
				{
					// Same seven names as the ComboboxemfLhs branch.
					string[] direcArray = {
						StringTable.StringAt178Len10(),
						StringTable.StringAt1164Len12(),
						StringTable.StringAt878Len40(),
						StringTable.StringAt32Len36(),
						StringTable.StringAt15508Len22(),
						StringTable.StringAt15124Len20(),
						StringTable.StringAt14480Len20()};

					Array.Sort(direcArray);
					// Seven entries set ComboboxbmpLhs to 8.
					ComboboxbmpLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewbmp holds the sorted seven.
						ExportListViewbmp.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt204Len8())
			{
				// Branch for StringTable.StringAt204Len8, driven by ComboboxemlLhs and
				// ComboboxemlRhs.
				ExportListView.Items.Clear();

				if (ComboboxemlLhs == ComboboxemlRhs)
				{
					// Forty-three names. They overlap heavily with the ComboboxmsgLhs and
					// ComboboxoftLhs lists but are not identical to either, so these three lists
					// have to be compared entry by entry before one is changed to match another.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt3772Len30(),
						StringTable.StringAt3242Len16(),
						StringTable.StringAt12684Len14(),
						StringTable.StringAt12450Len24(),
						StringTable.StringAt2278Len22(),
						StringTable.StringAt9862Len30(),
						StringTable.StringAt6184Len16(),
						StringTable.StringAt5876Len16(),
						StringTable.StringAt642Len26(),
						StringTable.StringAt68Len24(),
						StringTable.StringAt9084Len18(),
						StringTable.StringAt8812Len24(),
						StringTable.StringAt14840Len16(),
						StringTable.StringAt14324Len20(),
						StringTable.StringAt10558Len28(),
						StringTable.StringAt14878Len36(),
						StringTable.StringAt12856Len22(),
						StringTable.StringAt6108Len22(),
						StringTable.StringAt918Len20(),
						StringTable.StringAt11806Len22(),
						StringTable.StringAt9198Len28(),
						StringTable.StringAt1220Len8(),
						StringTable.StringAt10260Len16(),
						StringTable.StringAt9972Len22(),
						StringTable.StringAt9704Len26(),
						StringTable.StringAt7190Len30(),
						StringTable.StringAt13226Len22(),
						StringTable.StringAt12912Len28(),
						StringTable.StringAt14826Len14(),
						StringTable.StringAt840Len14(),
						StringTable.StringAt7286Len24(),
						StringTable.StringAt4600Len30(),
						StringTable.StringAt10694Len16(),
						StringTable.StringAt10224Len16(),
						StringTable.StringAt7592Len36(),
						StringTable.StringAt2562Len30(),
						StringTable.StringAt4562Len22(),
						StringTable.StringAt1534Len22()
					};

					Array.Sort(direcArray);
					// Forty-three entries give ComboboxemlLhs the value 44.
					ComboboxemlLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListVieweml receives the sorted forty-three names.
						ExportListVieweml.Add(direcArray[i]);
					}
				}
				else
				{
					// With the guard closed, the emptied view is filled by ExportListViewMatch.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt118Len8())
			{
				// Branch for StringTable.StringAt118Len8, using ComboboxmsgLhs and ComboboxmsgRhs.
				ExportListView.Items.Clear();

				if (ComboboxmsgLhs == ComboboxmsgRhs)
				{
					// Thirty-seven names. Among them are StringAt3604Len8, StringAt3430Len12 and
					// the final pair StringAt142Len28 and StringAt12618Len32, which the
					// ComboboxemlLhs list does not contain.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt3772Len30(),
						StringTable.StringAt3604Len8(),
						StringTable.StringAt12684Len14(),
						StringTable.StringAt2278Len22(),
						StringTable.StringAt9862Len30(),
						StringTable.StringAt6184Len16(),
						StringTable.StringAt5876Len16(),
						StringTable.StringAt68Len24(),
						StringTable.StringAt14324Len20(),
						StringTable.StringAt10558Len28(),
						StringTable.StringAt14878Len36(),
						StringTable.StringAt12856Len22(),
						StringTable.StringAt6108Len22(),
						StringTable.StringAt3430Len12(),
						StringTable.StringAt11806Len22(),
						StringTable.StringAt9198Len28(),
						StringTable.StringAt1220Len8(),
						StringTable.StringAt13656Len34(),
						StringTable.StringAt7006Len38(),
						StringTable.StringAt15276Len38(),
						StringTable.StringAt5734Len54(),
						StringTable.StringAt7190Len30(),
						StringTable.StringAt13226Len22(),
						StringTable.StringAt12912Len28(),
						StringTable.StringAt14826Len14(),
						StringTable.StringAt840Len14(),
						StringTable.StringAt7592Len36(),
						StringTable.StringAt2562Len30(),
						StringTable.StringAt4562Len22(),
						StringTable.StringAt1534Len22(),
						StringTable.StringAt142Len28(),
						StringTable.StringAt12618Len32()
						};

					Array.Sort(direcArray);
					// Thirty-seven entries set ComboboxmsgLhs to 38.
					ComboboxmsgLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewmsg mirrors the sorted rows.
						ExportListViewmsg.Add(direcArray[i]);
					}
				}
				else
				{
					// Repeat visits rely on ExportListViewMatch.
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt5670Len8())
			{
				// Branch for StringTable.StringAt5670Len8. This is a different member from
				// StringAt5670Len10, which selects the ComboboxppsxLhs branch further down.
				ExportListView.Items.Clear();

				if (ComboboxppsLhs == ComboboxppsRhs)
				{
					// Same fifteen names as the ComboboxDocLhs branch.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt4036Len24(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt11172Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt3508Len28(),
						StringTable.StringAt2910Len32(),
						StringTable.StringAt6344Len16(),
						StringTable.StringAt12824Len16()};

					Array.Sort(direcArray);
					// Fifteen entries give ComboboxppsLhs the value 16.
					ComboboxppsLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewpps gets the sorted fifteen.
						ExportListViewpps.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt15998Len8())
			{
				// Branch for StringTable.StringAt15998Len8, driven by ComboboxoftLhs and
				// ComboboxoftRhs.
				ExportListView.Items.Clear();

				if (ComboboxoftLhs == ComboboxoftRhs)
				{
					// Forty names. The list ends with the same two entries as the ComboboxmsgLhs
					// list and otherwise overlaps largely with the ComboboxemlLhs list.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt3772Len30(),
						StringTable.StringAt3604Len8(),
						StringTable.StringAt12684Len14(),
						StringTable.StringAt12450Len24(),
						StringTable.StringAt2278Len22(),
						StringTable.StringAt9862Len30(),
						StringTable.StringAt6184Len16(),
						StringTable.StringAt5876Len16(),
						StringTable.StringAt642Len26(),
						StringTable.StringAt68Len24(),
						StringTable.StringAt9084Len18(),
						StringTable.StringAt8812Len24(),
						StringTable.StringAt14324Len20(),
						StringTable.StringAt10558Len28(),
						StringTable.StringAt14878Len36(),
						StringTable.StringAt12856Len22(),
						StringTable.StringAt6108Len22(),
						StringTable.StringAt918Len20(),
						StringTable.StringAt3430Len12(),
						StringTable.StringAt11806Len22(),
						StringTable.StringAt9198Len28(),
						StringTable.StringAt1220Len8(),
						StringTable.StringAt10260Len16(),
						StringTable.StringAt9972Len22(),
						StringTable.StringAt7190Len30(),
						StringTable.StringAt13226Len22(),
						StringTable.StringAt12912Len28(),
						StringTable.StringAt14826Len14(),
						StringTable.StringAt840Len14(),
						StringTable.StringAt7592Len36(),
						StringTable.StringAt2562Len30(),
						StringTable.StringAt4562Len22(),
						StringTable.StringAt1534Len22(),
						StringTable.StringAt142Len28(),
						StringTable.StringAt12618Len32()};

					Array.Sort(direcArray);
					// Forty entries set ComboboxoftLhs to 41.
					ComboboxoftLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewoft holds the sorted forty names.
						ExportListViewoft.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt2012Len8())
			{
				// Branch for StringTable.StringAt2012Len8, using ComboboxpsdLhs and
				// ComboboxpsdRhs.
				ExportListView.Items.Clear();

				if (ComboboxpsdLhs == ComboboxpsdRhs)
				{
					// Fourteen names mixing six that also head the document-style lists, five
					// taken from the ComboboxemfLhs list, and three (StringAt15322Len22,
					// StringAt5624Len24, StringAt9908Len32) that the ComboboxaiLhs list also ends
					// with.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt178Len10(),
						StringTable.StringAt1164Len12(),
						StringTable.StringAt878Len40(),
						StringTable.StringAt32Len36(),
						StringTable.StringAt14480Len20(),
						StringTable.StringAt15322Len22(),
						StringTable.StringAt5624Len24(),
						StringTable.StringAt9908Len32()};

					Array.Sort(direcArray);
					// Fourteen entries give ComboboxpsdLhs the value 15.
					ComboboxpsdLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewpsd receives the sorted fourteen.
						ExportListViewpsd.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt1934Len6())
			{
				// Branch for StringTable.StringAt1934Len6, with ComboboxaiLhs and ComboboxaiRhs.
				ExportListView.Items.Clear();

				if (ComboboxaiLhs == ComboboxaiRhs)
				{
					// Nine names, the only list here that includes StringAt6864Len24.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt6864Len24(),
						StringTable.StringAt15322Len22(),
						StringTable.StringAt5624Len24(),
						StringTable.StringAt9908Len32()};

					Array.Sort(direcArray);
					// Nine entries set ComboboxaiLhs to 10.
					ComboboxaiLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewai holds the sorted nine.
						ExportListViewai.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt5050Len10())
			{
				// Branch for StringTable.StringAt5050Len10, using ComboboxpotxLhs and
				// ComboboxpotxRhs.
				ExportListView.Items.Clear();

				if (ComboboxpotxLhs == ComboboxpotxRhs)
				{
					// Same eighteen names as the ComboboxpptLhs branch.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt4036Len24(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt11172Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt3508Len28(),
						StringTable.StringAt2910Len32(),
						StringTable.StringAt6344Len16(),
						StringTable.StringAt12824Len16(),
						StringTable.StringAt2992Len20(),
						StringTable.StringAt2604Len36(),
						StringTable.StringAt11078Len38()};

					Array.Sort(direcArray);
					// Eighteen entries give ComboboxpotxLhs the value 19.
					ComboboxpotxLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewpotx.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt13098Len10())
			{
				// Branch for StringTable.StringAt13098Len10, driven by ComboboxdotxLhs and
				// ComboboxdotxRhs.
				ExportListView.Items.Clear();

				if (ComboboxdotxLhs == ComboboxdotxRhs)
				{
					// Same twenty-five names as the ComboboxdocxLhs branch.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt4036Len24(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt11172Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt3508Len28(),
						StringTable.StringAt1326Len18(),
						StringTable.StringAt960Len28(),
						StringTable.StringAt7628Len48(),
						StringTable.StringAt2910Len32(),
						StringTable.StringAt6344Len16(),
						StringTable.StringAt6130Len30(),
						StringTable.StringAt2358Len18(),
						StringTable.StringAt5226Len14(),
						StringTable.StringAt13108Len18(),
						StringTable.StringAt12824Len16(),
						StringTable.StringAt4112Len14(),
						StringTable.StringAt12344Len28(),
						StringTable.StringAt6830Len18()};

					Array.Sort(direcArray);
					// Twenty-five entries set ComboboxdotxLhs to 26.
					ComboboxdotxLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewdotx.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt5670Len10())
			{
				// Branch for StringTable.StringAt5670Len10, distinct from the StringAt5670Len8
				// value matched earlier, using ComboboxppsxLhs and ComboboxppsxRhs.
				ExportListView.Items.Clear();

				if (ComboboxppsxLhs == ComboboxppsxRhs)
				{
					// Same fifteen names as the ComboboxDocLhs and ComboboxppsLhs branches.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt4036Len24(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt11172Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt3508Len28(),
						StringTable.StringAt2910Len32(),
						StringTable.StringAt6344Len16(),
						StringTable.StringAt12824Len16()};

					Array.Sort(direcArray);
					// Fifteen entries give ComboboxppsxLhs the value 16.
					ComboboxppsxLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewppsx.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt4738Len10())
			{
				// Branch for StringTable.StringAt4738Len10, with ComboboxxltxLhs and
				// ComboboxxltxRhs.
				ExportListView.Items.Clear();

				if (ComboboxxltxLhs == ComboboxxltxRhs)
				{
					// Same sixteen names as the ComboboxXlsLhs branch.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt4036Len24(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt11172Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt3508Len28(),
						StringTable.StringAt2910Len32(),
						StringTable.StringAt6344Len16(),
						StringTable.StringAt12824Len16(),
						StringTable.StringAt6130Len30()};

					Array.Sort(direcArray);
					// Sixteen entries set ComboboxxltxLhs to 17.
					ComboboxxltxLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewxltx.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt126Len8())
			{
				// Branch for StringTable.StringAt126Len8, driven by ComboboxpotLhs and
				// ComboboxpotRhs.
				ExportListView.Items.Clear();

				if (ComboboxpotLhs == ComboboxpotRhs)
				{
					// Same eighteen names as the ComboboxpptLhs branch.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt4036Len24(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt11172Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt3508Len28(),
						StringTable.StringAt2910Len32(),
						StringTable.StringAt6344Len16(),
						StringTable.StringAt12824Len16(),
						StringTable.StringAt2992Len20(),
						StringTable.StringAt2604Len36(),
						StringTable.StringAt11078Len38()};

					Array.Sort(direcArray);
					// Eighteen entries give ComboboxpotLhs the value 19.
					ComboboxpotLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewpot.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt3874Len8())
			{
				// Branch for StringTable.StringAt3874Len8. The ComboboxdotmLhs branch below
				// matches StringAt3874Len10, a separate member.
				ExportListView.Items.Clear();

				if (ComboboxdotLhs == ComboboxdotRhs)
				{
					// Same twenty-five names as the ComboboxdocxLhs branch.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt4036Len24(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt11172Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt3508Len28(),
						StringTable.StringAt1326Len18(),
						StringTable.StringAt960Len28(),
						StringTable.StringAt7628Len48(),
						StringTable.StringAt2910Len32(),
						StringTable.StringAt6344Len16(),
						StringTable.StringAt6130Len30(),
						StringTable.StringAt2358Len18(),
						StringTable.StringAt5226Len14(),
						StringTable.StringAt13108Len18(),
						StringTable.StringAt12824Len16(),
						StringTable.StringAt4112Len14(),
						StringTable.StringAt12344Len28(),
						StringTable.StringAt6830Len18()};

					Array.Sort(direcArray);
					// Twenty-five entries set ComboboxdotLhs to 26.
					ComboboxdotLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewdot.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt3874Len10())
			{
				// Branch for StringTable.StringAt3874Len10, using ComboboxdotmLhs and
				// ComboboxdotmRhs.
				ExportListView.Items.Clear();

				if (ComboboxdotmLhs == ComboboxdotmRhs)
				{
					// Same twenty-five names again, shared with the docx, dotx, dot and docm
					// branches.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt4036Len24(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt11172Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt3508Len28(),
						StringTable.StringAt1326Len18(),
						StringTable.StringAt960Len28(),
						StringTable.StringAt7628Len48(),
						StringTable.StringAt2910Len32(),
						StringTable.StringAt6344Len16(),
						StringTable.StringAt6130Len30(),
						StringTable.StringAt2358Len18(),
						StringTable.StringAt5226Len14(),
						StringTable.StringAt13108Len18(),
						StringTable.StringAt12824Len16(),
						StringTable.StringAt4112Len14(),
						StringTable.StringAt12344Len28(),
						StringTable.StringAt6830Len18()};

					Array.Sort(direcArray);
					// Twenty-five entries give ComboboxdotmLhs the value 26.
					ComboboxdotmLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewdotm.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt4060Len10())
			{
				// Branch for StringTable.StringAt4060Len10, driven by ComboboxdocmLhs and
				// ComboboxdocmRhs.
				ExportListView.Items.Clear();

				if (ComboboxdocmLhs == ComboboxdocmRhs)
				{
					// Same twenty-five names as the ComboboxdocxLhs branch.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt4036Len24(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt11172Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt3508Len28(),
						StringTable.StringAt1326Len18(),
						StringTable.StringAt960Len28(),
						StringTable.StringAt7628Len48(),
						StringTable.StringAt2910Len32(),
						StringTable.StringAt6344Len16(),
						StringTable.StringAt6130Len30(),
						StringTable.StringAt2358Len18(),
						StringTable.StringAt5226Len14(),
						StringTable.StringAt13108Len18(),
						StringTable.StringAt12824Len16(),
						StringTable.StringAt4112Len14(),
						StringTable.StringAt12344Len28(),
						StringTable.StringAt6830Len18()};

					Array.Sort(direcArray);
					// Twenty-five entries set ComboboxdocmLhs to 26.
					ComboboxdocmLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewdocm.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt14470Len10())
			{
				// Branch for StringTable.StringAt14470Len10, with ComboboxxlsmLhs and
				// ComboboxxlsmRhs.
				ExportListView.Items.Clear();

				if (ComboboxxlsmLhs == ComboboxxlsmRhs)
				{
					// Same sixteen names as the ComboboxXlsLhs branch.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt4036Len24(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt11172Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt3508Len28(),
						StringTable.StringAt2910Len32(),
						StringTable.StringAt6344Len16(),
						StringTable.StringAt12824Len16(),
						StringTable.StringAt6130Len30()};

					Array.Sort(direcArray);
					// Sixteen entries give ComboboxxlsmLhs the value 17.
					ComboboxxlsmLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewxlsm.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt3594Len10())
			{
				// Branch for StringTable.StringAt3594Len10, using ComboboxxlsbLhs and
				// ComboboxxlsbRhs.
				ExportListView.Items.Clear();

				if (ComboboxxlsbLhs == ComboboxxlsbRhs)
				{
					// Same sixteen names as the ComboboxXlsLhs branch.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt4036Len24(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt11172Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt3508Len28(),
						StringTable.StringAt2910Len32(),
						StringTable.StringAt6344Len16(),
						StringTable.StringAt12824Len16(),
						StringTable.StringAt6130Len30()};

					Array.Sort(direcArray);
					// Sixteen entries set ComboboxxlsbLhs to 17.
					ComboboxxlsbLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewxlsb.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt4552Len10())
			{
				// Branch for StringTable.StringAt4552Len10, driven by ComboboxxltmLhs and
				// ComboboxxltmRhs.
				ExportListView.Items.Clear();

				if (ComboboxxltmLhs == ComboboxxltmRhs)
				{
					// Same sixteen names as the ComboboxXlsLhs branch, the last of the six
					// branches sharing this array.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt12940Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt4036Len24(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt10012Len18(),
						StringTable.StringAt11172Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt3508Len28(),
						StringTable.StringAt2910Len32(),
						StringTable.StringAt6344Len16(),
						StringTable.StringAt12824Len16(),
						StringTable.StringAt6130Len30()};

					Array.Sort(direcArray);
					// Sixteen entries give ComboboxxltmLhs the value 17.
					ComboboxxltmLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewxltm.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt15874Len8())
			{
				// Branch for StringTable.StringAt15874Len8, with ComboboxurlLhs and
				// ComboboxurlRhs.
				ExportListView.Items.Clear();

				if (ComboboxurlLhs == ComboboxurlRhs)
				{
					// Seven names that appear in no other list in this method.
					string[] direcArray = {
						StringTable.StringAt13816Len6(),
						StringTable.StringAt10050Len16(),
						StringTable.StringAt13192Len18(),
						StringTable.StringAt5680Len12(),
						StringTable.StringAt1126Len14(),
						StringTable.StringAt5060Len22(),
						StringTable.StringAt12132Len26()};

					Array.Sort(direcArray);
					// Seven entries set ComboboxurlLhs to 8.
					ComboboxurlLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewurl receives the sorted seven.
						ExportListViewurl.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt15778Len8())
			{
				// Branch for StringTable.StringAt15778Len8, using ComboboxmhtLhs and
				// ComboboxmhtRhs.
				ExportListView.Items.Clear();

				if (ComboboxmhtLhs == ComboboxmhtRhs)
				{
					// Ten names. StringAt2278Len8 is a separate member from the StringAt2278Len22
					// used in the ComboboxemlLhs list and gives its own row.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt2278Len8(),
						StringTable.StringAt1220Len8(),
						StringTable.StringAt11320Len22(),
						StringTable.StringAt15882Len22(),
						StringTable.StringAt10240Len20(),
						StringTable.StringAt9892Len16()};

					Array.Sort(direcArray);
					// Ten entries give ComboboxmhtLhs the value 11.
					ComboboxmhtLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewmht.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt15458Len8())
			{
				// Branch for StringTable.StringAt15458Len8, driven by ComboboxzipLhs and
				// ComboboxzipRhs.
				ExportListView.Items.Clear();

				if (ComboboxzipLhs == ComboboxzipRhs)
				{
					// Seven names, identical to the ComboboxxpsLhs list and shared with no other
					// branch.
					string[] direcArray = {
						StringTable.StringAt10096Len24(),
						StringTable.StringAt13432Len18(),
						StringTable.StringAt5608Len40(),
						StringTable.StringAt4646Len32(),
						StringTable.StringAt3382Len28(),
						StringTable.StringAt3378Len32(),
						StringTable.StringAt10626Len34()
					};

					Array.Sort(direcArray);
					// Seven entries set ComboboxzipLhs to 8.
					ComboboxzipLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewzip.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt15552Len8())
			{
				// Branch for StringTable.StringAt15552Len8, with ComboboxxpsLhs and
				// ComboboxxpsRhs.
				ExportListView.Items.Clear();

				if (ComboboxxpsLhs == ComboboxxpsRhs)
				{
					// Same seven names as the ComboboxzipLhs branch.
					string[] direcArray = {
						StringTable.StringAt10096Len24(),
						StringTable.StringAt13432Len18(),
						StringTable.StringAt5608Len40(),
						StringTable.StringAt4646Len32(),
						StringTable.StringAt3382Len28(),
						StringTable.StringAt3378Len32(),
						StringTable.StringAt10626Len34()};

					Array.Sort(direcArray);
					// Seven entries give ComboboxxpsLhs the value 8.
					ComboboxxpsLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewxps.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt12408Len8())
			{
				// Branch for StringTable.StringAt12408Len8, using ComboboxodgLhs and
				// ComboboxodgRhs.
				ExportListView.Items.Clear();

				if (ComboboxodgLhs == ComboboxodgRhs)
				{
					// Thirteen names. The first five are shared with the ComboboxodtLhs,
					// ComboboxodpLhs, ComboboxodsLhs and ComboboxottLhs lists, and the remaining
					// eight are specific to this branch.
					string[] direcArray =
					{
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt9784Len16(),
						StringTable.StringAt5838Len20(),
						StringTable.StringAt9102Len30(),
						StringTable.StringAt4802Len22(),
						StringTable.StringAt4280Len22(),
						StringTable.StringAt3502Len34(),
						StringTable.StringAt11116Len18(),
						StringTable.StringAt2904Len38()
					};

					Array.Sort(direcArray);
					// Thirteen entries set ComboboxodgLhs to 14.
					ComboboxodgLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewodg.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt3108Len8())
			{
				// Branch for StringTable.StringAt3108Len8, driven by ComboboxodtLhs and
				// ComboboxodtRhs.
				ExportListView.Items.Clear();

				if (ComboboxodtLhs == ComboboxodtRhs)
				{
					// Thirteen names: the same five leading entries as the ComboboxodgLhs list,
					// then eight found only here.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt2334Len16(),
						StringTable.StringAt1974Len20(),
						StringTable.StringAt1198Len30(),
						StringTable.StringAt4994Len22(),
						StringTable.StringAt4530Len22(),
						StringTable.StringAt4002Len34(),
						StringTable.StringAt10920Len18(),
						StringTable.StringAt14216Len38()
						};

					Array.Sort(direcArray);
					// Thirteen entries give ComboboxodtLhs the value 14.
					ComboboxodtLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewodt.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt12238Len8())
			{
				// Branch for StringTable.StringAt12238Len8, with ComboboxodpLhs and
				// ComboboxodpRhs.
				ExportListView.Items.Clear();

				if (ComboboxodpLhs == ComboboxodpRhs)
				{
					// Thirteen names, again the shared five plus eight of its own.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt14308Len16(),
						StringTable.StringAt14054Len20(),
						StringTable.StringAt2490Len30(),
						StringTable.StringAt8422Len22(),
						StringTable.StringAt610Len22(),
						StringTable.StringAt12416Len34(),
						StringTable.StringAt8042Len18(),
						StringTable.StringAt11342Len38()
					};

					Array.Sort(direcArray);
					// Thirteen entries set ComboboxodpLhs to 14.
					ComboboxodpLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewodp.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt2874Len8())
			{
				// Branch for StringTable.StringAt2874Len8, using ComboboxodsLhs and
				// ComboboxodsRhs.
				ExportListView.Items.Clear();

				if (ComboboxodsLhs == ComboboxodsRhs)
				{
					// Thirteen names: the shared five leading entries and eight used by no other
					// branch.
					string[] direcArray =
					{
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt10510Len16(),
						StringTable.StringAt13988Len20(),
						StringTable.StringAt5108Len30(),
						StringTable.StringAt9276Len22(),
						StringTable.StringAt11048Len22(),
						StringTable.StringAt12262Len34(),
						StringTable.StringAt11754Len18(),
						StringTable.StringAt11134Len38()
					};

					Array.Sort(direcArray);
					// Thirteen entries give ComboboxodsLhs the value 14.
					ComboboxodsLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewods.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt5296Len8())
			{
				// Branch for StringTable.StringAt5296Len8, driven by ComboboxottLhs and
				// ComboboxottRhs.
				ExportListView.Items.Clear();

				if (ComboboxottLhs == ComboboxottRhs)
				{
					// Thirteen names, the shared five plus eight specific to this branch.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt5298Len16(),
						StringTable.StringAt4840Len20(),
						StringTable.StringAt6314Len30(),
						StringTable.StringAt8998Len22(),
						StringTable.StringAt12322Len22(),
						StringTable.StringAt5016Len34(),
						StringTable.StringAt4142Len18(),
						StringTable.StringAt14108Len38()};

					Array.Sort(direcArray);
					// Thirteen entries set ComboboxottLhs to 14.
					ComboboxottLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewott.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt2592Len8())
			{
				// Branch for StringTable.StringAt2592Len8, with ComboboxvsdLhs and ComboboxvsdRhs.
				ExportListView.Items.Clear();

				if (ComboboxvsdLhs == ComboboxvsdRhs)
				{
					// Eleven names drawn from the document-style entries plus StringAt3218Len24.
					// The ComboboxvssLhs branch uses the identical eleven.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt3218Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt12824Len16(),
						StringTable.StringAt5226Len14(),
						StringTable.StringAt3508Len28()
					};

					Array.Sort(direcArray);
					// Eleven entries give ComboboxvsdLhs the value 12.
					ComboboxvsdLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewvsd.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt11196Len8())
			{
				// Branch for StringTable.StringAt11196Len8, using ComboboxvssLhs and
				// ComboboxvssRhs.
				ExportListView.Items.Clear();

				if (ComboboxvssLhs == ComboboxvssRhs)
				{
					// Same eleven names as the ComboboxvsdLhs branch.
					string[] direcArray = {
						StringTable.StringAt7988Len10(),
						StringTable.StringAt9376Len12(),
						StringTable.StringAt6266Len14(),
						StringTable.StringAt12698Len16(),
						StringTable.StringAt13832Len16(),
						StringTable.StringAt10848Len30(),
						StringTable.StringAt3218Len24(),
						StringTable.StringAt9368Len20(),
						StringTable.StringAt12824Len16(),
						StringTable.StringAt5226Len14(),
						StringTable.StringAt3508Len28()
					};

					Array.Sort(direcArray);
					// Eleven entries set ComboboxvssLhs to 12.
					ComboboxvssLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						ExportListViewvss.Add(direcArray[i]);
					}
				}
				else
				{
					ExportListViewMatch();
				}
			}
			else if (SelectedComboBox == StringTable.StringAt1024Len12())
			{
				// Last matched branch, for StringTable.StringAt1024Len12, driven by
				// ComboboxfolderLhs and ComboboxfolderRhs.
				ExportListView.Items.Clear();

				if (ComboboxfolderLhs == ComboboxfolderRhs)
				{
					// Seven names, three of which (StringAt9376Len12, StringAt13480Len14,
					// StringAt616Len16) also appear in the ExportListViewGeneral list.
					string[] direcArray = {
						StringTable.StringAt9376Len12(),
						StringTable.StringAt160Len8(),
						StringTable.StringAt134Len8(),
						StringTable.StringAt2478Len12(),
						StringTable.StringAt13480Len14(),
						StringTable.StringAt616Len16(),
						StringTable.StringAt8836Len28()
					};

					Array.Sort(direcArray);
					// Seven entries give ComboboxfolderLhs the value 8.
					ComboboxfolderLhs = direcArray.Count() + 1;
					for (var i = 0; i < direcArray.Length; i++)
					{
						ExportListView.Items.Add(direcArray[i]);
						// ExportListViewfolder receives the sorted seven.
						ExportListViewfolder.Add(direcArray[i]);
					}
				}
				else
				{
					// After the first build, this value is handled by ExportListViewMatch.
					ExportListViewMatch();
				}
			}
			else
			{
				// Reached only when the selected text equals none of the members tested above. The
				// view is not cleared on this path, so the rows from the previous selection stay
				// in place, and Show blocks until the user dismisses the box.
				MessageBox.Show(StringTable.StringAt5174Len16());
			}

			// Runs after every path, including the unmatched one. After a fresh build it selects
			// the alphabetically first name. On the unmatched path it selects the first row left
			// over from the previous selection.
			ExportListView.SelectedIndex = 0;
		}
	}
}
