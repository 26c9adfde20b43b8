/*
 * Fills the export list from one of many per-type source collections, chosen by a combo-box key,
 * and moves the user's selected entries from that list into the details list. ExportListViewMatch
 * compares SelectedComboBox with keys returned by StringTable methods. It clears ExportListView,
 * copies the matching collection's items into it and then selects the first row.
 * MoveRightButton_Click takes the current selection and wraps each entry in a User whose Group is
 * the combo box's selected value. It appends each User to the shared items collection shown by
 * DetailsListView and removes the entry from ExportListView. The source collections are never
 * changed here, so calling ExportListViewMatch again brings back entries that were already moved,
 * while items keeps growing across keys.
 */
#pragma warning disable
#region "Using directives"

using System;
using MVVMSample;
using Microsoft.Win32;
using DocumentFormat.OpenXml;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;
using System.Windows.Threading;
using System.Collections.Generic;
using DocumentFormat.OpenXml.Packaging;
using System.Xml.Serialization;
using System.Text.RegularExpressions;
#pragma warning restore
#endregion

namespace Pelvera.FSMetaX
{
    public partial class FsMetaDataRequiredFileUI
    {
        /// <summary>
        /// Rebuilds ExportListView for the current SelectedComboBox by picking exactly one source
        /// collection and copying its items in. Each branch follows the same steps: clear, test for
        /// an empty source, otherwise copy. Callers should run it whenever the selected key
        /// changes, because ExportListView keeps its old contents until this runs.
        /// MoveRightButton_Click relies on it to fill the list it moves entries out of.
        /// </summary>
        public void ExportListViewMatch()
        {
            // Cases are tested top to bottom and the first matching `when` guard wins, so if two
            // StringTable methods returned the same string, only the earlier case would run. A
            // null SelectedComboBox matches none of them, because the `string key` pattern does
            // not match null. In that case nothing is cleared and only the final SelectedIndex
            // assignment runs.
            switch (SelectedComboBox)
            {
                // Each guard compares strings with ==, which checks the characters for an exact,
                // case-sensitive match. A key that differs only in case or spacing falls through
                // every case.
                case string key when key == MVVMSample.StringTable.KeyGeneral():
                    {
                        // Clearing comes first so the list never mixes entries from the previously
                        // selected key with the new one. Without it, switching keys would append
                        // to whatever was shown before.
                        ExportListView.Items.Clear();
                        // When the source collection is empty, the list is left cleared and only
                        // its IsEnabled flag is set to true. No placeholder row is added.
                        if (ExportListViewGeneral.Count == 0)
                        {
                            ExportListView.IsEnabled = true;
                        }
                        else
                        {
                            // Items are copied one by one in the collection's enumeration order,
                            // and duplicates are copied as they are. Later, MoveRightButton_Click
                            // finds entries by their string value, so a duplicate value always
                            // resolves to its first occurrence.
                            foreach (var item in ExportListViewGeneral)
                            {
                                ExportListView.Items.Add(item);
                            }
                        }
                        break;
                    }
                case string key when key == MVVMSample.StringTable.KeyDoc():
                    {
                        ExportListView.Items.Clear();
                        if (ExportListViewdoc.Count == 0)
                        {
                            ExportListView.IsEnabled = true;
                        }
                        else
                        {
                            foreach (var item in ExportListViewdoc)
                            {
                                ExportListView.Items.Add(item);
                            }
                        }
                        break;
                    }
                // The same clear, check and copy steps repeat for each key. Only the source
                // collection changes, so an edit to the steps has to be made in every case to keep
                // them consistent.
                case string key when key == MVVMSample.StringTable.KeyXls():
                    {
                        ExportListView.Items.Clear();
                        if (ExportListViewxls.Count == 0)
                        {
                            ExportListView.IsEnabled = true;
                        }
                        else
                        {
                            foreach (var item in ExportListViewxls)
                            {
                                ExportListView.Items.Add(item);
                            }
                        }
                        break;
                    }
                case string key when key == MVVMSample.StringTable.KeyDocx():
                    {
                        ExportListView.Items.Clear();
                        if (ExportListViewdocx.Count == 0)
                        {
                            ExportListView.IsEnabled = true;
                        }
                        else
                        {
                            foreach (var item in ExportListViewdocx)
                            {
                                ExportListView.Items.Add(item);
                            }
                        }
                        break;
                    }
                case string key when key == MVVMSample.StringTable.KeyXlsx():
                    {
                        ExportListView.Items.Clear();
                        if (ExportListViewxlsx.Count == 0)
                        {
                            ExportListView.IsEnabled = true;
                        }
                        else
                        {
                            foreach (var item in ExportListViewxlsx)
                            {
                                ExportListView.Items.Add(item);
                            }
                        }
                        break;
                    }
                case string key when key == MVVMSample.StringTable.KeyPpt():
                    {
                        ExportListView.Items.Clear();
                        if (ExportListViewppt.Count == 0)
                        {
                            ExportListView.IsEnabled = true;
                        }
                        else
                        {
                            foreach (var item in ExportListViewppt)
                            {
                                ExportListView.Items.Add(item);
                            }
                        }
                        break;
                    }
                case string key when key == MVVMSample.StringTable.KeyPptx():
                    {
                        ExportListView.Items.Clear();
                        if (ExportListViewpptx.Count == 0)
                        {
                            ExportListView.IsEnabled = true;
                        }
                        else
                        {
                            foreach (var item in ExportListViewpptx)
                            {
                                ExportListView.Items.Add(item);
                            }
                        }
                        break;
                    }
                // The source here is ExportListViewemf. As in the other cases, an empty source
                // leaves the list cleared and enabled.
                case string key when key == MVVMSample.StringTable.KeyEmf():
                    {
                        ExportListView.Items.Clear();
                        if (ExportListViewemf.Count == 0)
                        {
                            ExportListView.IsEnabled = true;
                        }
                        else
                        {
                            foreach (var item in ExportListViewemf)
                            {
                                ExportListView.Items.Add(item);
                            }
                        }
                        break;
                    }
                case string key when key == MVVMSample.StringTable.KeyWmf():
                    {
                        ExportListView.Items.Clear();
                        if (ExportListViewwmf.Count == 0)
                        {
                            ExportListView.IsEnabled = true;
                        }
                        else
                        {
                            foreach (var item in ExportListViewwmf)
                            {
                                ExportListView.Items.Add(item);
                            }
                        }
                        break;
                    }
                case string key when key == MVVMSample.StringTable.KeyIco():
                    {
                        ExportListView.Items.Clear();
                        if (ExportListViewico.Count == 0)
                        {
                            ExportListView.IsEnabled = true;
                        }
                        else
                        {
                            foreach (var item in ExportListViewico)
                            {
                                ExportListView.Items.Add(item);
                            }
                        }
                        break;
                    }
                case string key when key == MVVMSample.StringTable.KeyWma():
                    {
                        ExportListView.Items.Clear();
                        if (ExportListViewwma.Count == 0)
                        {
                            ExportListView.IsEnabled = true;
                        }
                        else
                        {
                            foreach (var item in ExportListViewwma)
                            {
                                ExportListView.Items.Add(item);
                            }
                        }
                        break;
                    }
                case string key when key == MVVMSample.StringTable.KeyWmv():
                    {
                        ExportListView.Items.Clear();
                        if (ExportListViewwmv.Count == 0)
                        {
                            ExportListView.IsEnabled = true;
                        }
                        else
                        {
                            foreach (var item in ExportListViewwmv)
                            {
                                ExportListView.Items.Add(item);
                            }
                        }
                        break;
                    }
                case string key when key == MVVMSample.StringTable.KeyMp3():
                    {
                        ExportListView.Items.Clear();
                        if (ExportListViewmp3.Count == 0)
                        {
                            ExportListView.IsEnabled = true;
                        }
                        else
                        {
                            foreach (var item in ExportListViewmp3)
                            {
                                ExportListView.Items.Add(item);
                            }
                        }
                        break;
                    }
                case string key when key == MVVMSample.StringTable.KeyPdf():
                    {
                        ExportListView.Items.Clear();
                        if (ExportListViewpdf.Count == 0)
                        {
                            ExportListView.IsEnabled = true;
                        }
                        else
                        {
                            foreach (var item in ExportListViewpdf)
                            {
                                ExportListView.Items.Add(item);
                            }
                        }
                        break;
                    }                
                // From here on, some cases use tab indentation. The logic is the same as the
                // space-indented cases above.
                case string key when key == MVVMSample.StringTable.KeyJpg():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewjpg.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewjpg)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.KeyTif():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewtif.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewtif)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                // From this case on, the keys come from StringTable methods named by position and
                // length, not by type. Which collection is filled is decided only by the field
                // named in the body, here ExportListViewpng.
                case string key when key == MVVMSample.StringTable.StringAt1488Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewpng.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewpng)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt1316Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewgif.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewgif)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt1156Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewbmp.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewbmp)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt204Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListVieweml.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListVieweml)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt118Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewmsg.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewmsg)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt5670Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewpps.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewpps)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt15998Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewoft.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewoft)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt2012Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewpsd.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewpsd)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt1934Len6():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewai.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewai)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt5050Len10():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewpotx.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewpotx)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt13098Len10():
                    {
                    	// Unlike every other case, an empty ExportListViewdotx calls
                    	// ComboboxContinue, and IsEnabled is not set in this branch. The list
                    	// still stays cleared, because the Clear call runs before the check.
                    	ExportListView.Items.Clear();
                    	if (ExportListViewdotx.Count == 0)
                    	{
                    		// ComboboxContinue runs only on this empty path. Whatever it does
                    		// happens after the clear and before SelectedIndex is set below.
                    		ComboboxContinue();
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewdotx)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt5670Len10():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewppsx.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewppsx)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt4738Len10():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewxltx.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewxltx)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt126Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewpot.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewpot)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt3874Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewdot.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewdot)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt3874Len10():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewdotm.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewdotm)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt4060Len10():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewdocm.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewdocm)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }                
                // The source for this key is ExportListViewxlsm. Matching still depends only on
                // the string returned by the StringTable method in the guard.
                case string key when key == MVVMSample.StringTable.StringAt14470Len10():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewxlsm.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewxlsm)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt3594Len10():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewxlsb.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewxlsb)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt4552Len10():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewxltm.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewxltm)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt15874Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewurl.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewurl)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt15778Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewmht.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewmht)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt15458Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewzip.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewzip)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt15552Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewxps.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewxps)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt12408Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewodg.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewodg)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt3108Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewodt.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewodt)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt12238Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewodp.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewodp)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt2874Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewods.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewods)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt5296Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewott.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewott)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt2592Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewvsd.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewvsd)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                case string key when key == MVVMSample.StringTable.StringAt11196Len8():
                    {
                    	ExportListView.Items.Clear();
                    	if (ExportListViewvss.Count == 0)
                    	{
                    		ExportListView.IsEnabled = true;
                    	}
                    	else
                    	{
                    		foreach (var item in ExportListViewvss)
                            {
                                ExportListView.Items.Add(item);
                            }
                    	}
                    	break;
                    }
                // This is the last case, and its source is ExportListViewfolder. Its key method
                // name carries a different length from most of the others, and like all keys it
                // matches only on exact string equality.
                case string key when key == MVVMSample.StringTable.StringAt1024Len12():
                    {
                        ExportListView.Items.Clear();
                        if (ExportListViewfolder.Count == 0)
                        {
                            ExportListView.IsEnabled = true;
                        }
                        else
                        {
                            foreach (var item in ExportListViewfolder)
                            {
                                ExportListView.Items.Add(item);
                            }
                        }
                        break;
                    }
            }
            // This runs after every branch and also when no case matched. When the list was
            // filled, the first row becomes selected, so MoveRightButton_Click has a selection to
            // act on even if the user clicks nothing.
            ExportListView.SelectedIndex = 0;
        }
		
		/// <summary>
		/// Moves every selected entry of ExportListView into DetailsListView as a User. The current
		/// combo-box value becomes the User's Group and the entry's text becomes its Name. For
		/// example, if "a" and "b" are selected under group "G", items gains {G,a} and {G,b}, and
		/// both rows leave ExportListView. Any exception stops the loop partway; entries already
		/// handled stay moved.
		/// </summary>
		private void MoveRightButton_Click(object sender, RoutedEventArgs e)		
        {
            // The single try covers the whole move, so a failure on one entry skips the remaining
            // entries. Earlier entries are not rolled back.
            try
            {
                // The selection is copied to a plain list first. Removing an item from
                // ExportListView also removes it from SelectedItems, which would shift the indices
                // while the loop is still reading them. Copying keeps one fixed set of values to
                // process.
                List<string> MoveList = new List<string>();
                for (int i = 0; i < ExportListView.SelectedItems.Count; i++)
                {
                    // Each selected item is stored by its ToString text. Everything after this
                    // point works with strings, not with the original item objects.
                    MoveList.Add(ExportListView.SelectedItems[i].ToString());
                }
                // The loop processes the entries in the order in which SelectedItems listed them,
                // one at a time.
                for (int j = 0; j < MoveList.Count; j++)
                {
                    // The group is read again on every pass. A null SelectedValue causes a
                    // NullReferenceException here, which jumps to the catch before anything is
                    // added for this entry.
                    string value1 = combobox.SelectedValue.ToString();
                    string value2 = MoveList[j];
                    // IndexOf looks for the first item equal to this string. If several rows share
                    // the same text, the first one is removed each time. If no item equals the
                    // string, IndexOf returns -1, and the RemoveAt below throws into the catch.
                    int index = ExportListView.Items.IndexOf(value2);
                    // The User is appended before the row is removed. So if RemoveAt fails, the
                    // entry is already in items while it is still visible in ExportListView.
                    items.Add(new User() { Group = value1, Name = value2 });
                    // ItemsSource is set to the same items collection on every pass.
                    // DetailsListView therefore always shows the whole accumulated collection,
                    // including entries moved under earlier keys.
                    DetailsListView.ItemsSource = items;
                    // The row is removed by the index found above, which takes it out of the
                    // export list so it cannot be moved twice from the current fill.
                    ExportListView.Items.RemoveAt(index);
                    // MoveRightSelectAll is called once per moved entry, each time after that
                    // entry has left ExportListView.
                    MoveRightSelectAll();
                    // The enabled state of SecondpageWindow is recomputed after each entry, using
                    // the row count of DetailsListView. So it ends up enabled whenever at least
                    // one row is shown there.
                    if (DetailsListView.Items.Count != 0)
                    {
                        SecondpageWindow.IsEnabled = true;
                    }
                    else
                    {
                        SecondpageWindow.IsEnabled = false;
                    }
                }
            }
            catch (Exception)
            {
                // Every exception type lands here. The handler only sets ExportListView.IsEnabled
                // to true, and nothing done before the failure is undone.
                ExportListView.IsEnabled = true;
            }

        }
        
    }
}
