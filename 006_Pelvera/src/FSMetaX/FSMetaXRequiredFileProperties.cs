/*
 * Moves the file entry selected in DetailsListView back into the export list for its group,
 * keeping that list sorted. The click handler reads the selected User and compares its Group with
 * group names from StringTable in turn; the first equal name picks the target export list. The
 * name is merged into that list through MoveLefttButtonGeneral, a shared scratch buffer that each
 * branch fills, sorts, copies back and empties, and then ExportListViewMatch is called. Finally
 * the User is removed from items and the grouped view of DetailsListView is rebuilt. Any exception
 * along the way ends in a message box.
 */
using MVVMSample;
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Markup;

namespace Pelvera.FSMetaX
{
	/// <summary>
	/// Interaction logic for FSMetaXRequiredFileProperties.xaml
	/// </summary>
	public partial class FSMetaXRequiredFileProperties : Page, IComponentConnector
	{
		/// <summary>
		/// Click handler for moving an entry left. It needs DetailsListView to have a selected item
		/// that is a User. The User's Name is the entry that moves and its Group chooses the export
		/// list. Routing the name and removing the User from items both happen in this one call, so
		/// the entry leaves the details side and appears on the export side together.
		/// </summary>
		private void MoveLefttButton_Click(object sender, RoutedEventArgs e)
		{
			// Everything runs inside one try. A failure at any step, such as a missing selection,
			// is reported through the catch instead of escaping the event handler.
			try
			{
				// The as-cast gives null when nothing is selected or the item is not a User.
				// Reading Name on the next line then throws NullReferenceException, which goes to
				// the catch before any list has changed.
				User user = DetailsListView.SelectedItem as User;
				string fileName = user.Name;
				string fileType = user.Group;
				_ = DetailsListView.SelectedIndex;
				// Branches are tested top to bottom with the == string operator, which compares
				// ordinally and case-sensitively, and the first equal group wins. If no group name
				// matches, no export list gets the name, but the User is still removed from items
				// below.
				if (fileType == StringTable.GeneralGroupName())
				{
					// The name is appended without checking for an existing copy, so an entry
					// already in the list appears twice after the merge.
					ExportListViewGeneral.Add(fileName);
					// Every branch uses the same merge: copy the target list into
					// MoveLefttButtonGeneral, empty the target, sort the buffer, then copy it
					// back. For example, the target holds "b","c" and the moved name is "a". After
					// Add it holds "b","c","a", the buffer gets the same three items, Sort turns
					// them into "a","b","c", and that order is written back.
					foreach (string item in ExportListViewGeneral)
					{
						MoveLefttButtonGeneral.Add(item);
					}
					// Clearing the target before the copy-back keeps entries from appearing twice.
					// Without it, the sorted buffer would be appended after the unsorted
					// originals.
					ExportListViewGeneral.Clear();
					// Sorting happens in the buffer, not in the export list, so the list only ever
					// receives an already ordered sequence.
					MoveLefttButtonGeneral.Sort();
					// This index loop writes the buffer back in sorted order. Count is read on
					// each pass, but nothing inside the loop changes the buffer, so the loop runs
					// once per item.
					for (int i = 0; i < MoveLefttButtonGeneral.Count; i++)
					{
						ExportListViewGeneral.Add(MoveLefttButtonGeneral[i]);
					}
					// This is called only after the target list holds its final sorted contents,
					// so whatever it compares or refreshes sees the moved entry in place.
					ExportListViewMatch();
					// The buffer is shared by every branch. Emptying it here means the next click,
					// whichever branch it takes, starts with only that branch's items.
					MoveLefttButtonGeneral.Clear();
				}
				else if (fileType == StringTable.DocGroupName())
				{
					// Same merge as the first branch, into ExportListViewdoc.
					ExportListViewdoc.Add(fileName);
					foreach (string item in ExportListViewdoc)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.XlsGroupName())
				{
					ExportListViewxls.Add(fileName);
					foreach (string item in ExportListViewxls)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.XlsxGroupName())
				{
					ExportListViewxlsx.Add(fileName);
					foreach (string item in ExportListViewxlsx)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.PptGroupName())
				{
					ExportListViewppt.Add(fileName);
					foreach (string item in ExportListViewppt)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.PptxGroupName())
				{
					ExportListViewpptx.Add(fileName);
					foreach (string item in ExportListViewpptx)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.EmfGroupName())
				{
					ExportListViewemf.Add(fileName);
					foreach (string item in ExportListViewemf)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.WmfGroupName())
				{
					ExportListViewwmf.Add(fileName);
					foreach (string item in ExportListViewwmf)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.IcoGroupName())
				{
					// Same merge into ExportListViewico. Only the StringTable entry compared and
					// the list filled differ between branches; keeping each name paired with the
					// right list is what sends a group to its list.
					ExportListViewico.Add(fileName);
					foreach (string item in ExportListViewico)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.WmaGroupName())
				{
					ExportListViewwma.Add(fileName);
					foreach (string item in ExportListViewwma)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.WmvGroupName())
				{
					ExportListViewwmv.Add(fileName);
					foreach (string item in ExportListViewwmv)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.DocxGroupName())
				{
					ExportListViewdocx.Add(fileName);
					foreach (string item in ExportListViewdocx)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.Mp3GroupName())
				{
					ExportListViewmp3.Add(fileName);
					foreach (string item in ExportListViewmp3)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.PdfGroupName())
				{
					ExportListViewpdf.Add(fileName);
					foreach (string item in ExportListViewpdf)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.JpgGroupName())
				{
					ExportListViewjpg.Add(fileName);
					foreach (string item in ExportListViewjpg)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.TifGroupName())
				{
					ExportListViewtif.Add(fileName);
					foreach (string item in ExportListViewtif)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt1488Len8())
				{
					ExportListViewpng.Add(fileName);
					foreach (string item in ExportListViewpng)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt1316Len8())
				{
					ExportListViewgif.Add(fileName);
					foreach (string item in ExportListViewgif)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt1156Len8())
				{
					ExportListViewbmp.Add(fileName);
					foreach (string item in ExportListViewbmp)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt204Len8())
				{
					ExportListVieweml.Add(fileName);
					foreach (string item in ExportListVieweml)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt118Len8())
				{
					ExportListViewmsg.Add(fileName);
					foreach (string item in ExportListViewmsg)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt5670Len8())
				{
					ExportListViewpps.Add(fileName);
					foreach (string item in ExportListViewpps)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt15998Len8())
				{
					ExportListViewoft.Add(fileName);
					foreach (string item in ExportListViewoft)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt2012Len8())
				{
					ExportListViewpsd.Add(fileName);
					foreach (string item in ExportListViewpsd)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt1934Len6())
				{
					ExportListViewai.Add(fileName);
					foreach (string item in ExportListViewai)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt5050Len10())
				{
					ExportListViewpotx.Add(fileName);
					foreach (string item in ExportListViewpotx)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt13098Len10())
				{
					ExportListViewdotx.Add(fileName);
					foreach (string item in ExportListViewdotx)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt5670Len10())
				{
					ExportListViewppsx.Add(fileName);
					foreach (string item in ExportListViewppsx)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt4738Len10())
				{
					ExportListViewxltx.Add(fileName);
					foreach (string item in ExportListViewxltx)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt126Len8())
				{
					ExportListViewpot.Add(fileName);
					foreach (string item in ExportListViewpot)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt3874Len8())
				{
					ExportListViewdot.Add(fileName);
					foreach (string item in ExportListViewdot)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt3874Len10())
				{
					ExportListViewdotm.Add(fileName);
					foreach (string item in ExportListViewdotm)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt4060Len10())
				{
					ExportListViewdocm.Add(fileName);
					foreach (string item in ExportListViewdocm)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt14470Len10())
				{
					ExportListViewxlsm.Add(fileName);
					foreach (string item in ExportListViewxlsm)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt3594Len10())
				{
					ExportListViewxlsb.Add(fileName);
					foreach (string item in ExportListViewxlsb)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt4552Len10())
				{
					ExportListViewxltm.Add(fileName);
					foreach (string item in ExportListViewxltm)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt15874Len8())
				{
					ExportListViewurl.Add(fileName);
					foreach (string item in ExportListViewurl)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt15778Len8())
				{
					ExportListViewmht.Add(fileName);
					foreach (string item in ExportListViewmht)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt15458Len8())
				{
					ExportListViewzip.Add(fileName);
					foreach (string item in ExportListViewzip)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt15552Len8())
				{
					ExportListViewxps.Add(fileName);
					foreach (string item in ExportListViewxps)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt12408Len8())
				{
					ExportListViewodg.Add(fileName);
					foreach (string item in ExportListViewodg)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt3108Len8())
				{
					ExportListViewodt.Add(fileName);
					foreach (string item in ExportListViewodt)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt12238Len8())
				{
					ExportListViewodp.Add(fileName);
					foreach (string item in ExportListViewodp)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt2874Len8())
				{
					ExportListViewods.Add(fileName);
					foreach (string item in ExportListViewods)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt5296Len8())
				{
					ExportListViewott.Add(fileName);
					foreach (string item in ExportListViewott)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt2592Len8())
				{
					ExportListViewvsd.Add(fileName);
					foreach (string item in ExportListViewvsd)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt11196Len8())
				{
					ExportListViewvss.Add(fileName);
					foreach (string item in ExportListViewvss)
					{
						MoveLefttButtonGeneral.Add(item);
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
				else if (fileType == StringTable.StringAt1024Len12())
				{
					ExportListViewfolder.Add(fileName);
					foreach (string item in ExportListViewfolder)
					{
						MoveLefttButtonGeneral.Add(item);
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
				// The selection is read again after the merge, and this User is removed from items
				// so the entry leaves the details side. This point is reached only after the first
				// read produced a User, since otherwise the method already jumped to the catch.
				User selectedUser = DetailsListView.SelectedItem as User;
				items.Remove(selectedUser);
				// ItemsSource is set to items again after the removal. The default view of that
				// source is then fetched so its grouping can be set up anew.
				DetailsListView.ItemsSource = items;
				// GetDefaultView returns the view WPF keeps for this source collection. The cast
				// assumes that view is a CollectionView; a failed cast would also end in the
				// catch.
				CollectionView collectionView = (CollectionView)CollectionViewSource.GetDefaultView(DetailsListView.ItemsSource);
				// The grouping key is a property name taken from StringTable.
				// PropertyGroupDescription groups the items by the value of that property on each
				// item.
				PropertyGroupDescription propertyGroupDescription = new PropertyGroupDescription(StringTable.GroupPropertyName());
				// Existing group descriptions are cleared first because each description adds a
				// grouping level. Adding again without clearing would nest the items under one
				// more repeated level on every click.
				collectionView.GroupDescriptions.Clear();
				collectionView.GroupDescriptions.Add(propertyGroupDescription);
			}
			catch
			{
				// Every exception in the handler ends here with one fixed message from
				// StringTable, whatever its cause. The exception itself is not inspected, and any
				// list changes made before the failure are kept.
				MessageBox.Show(StringTable.StringAt5546Len62());
			}
		}
	}
}
