using MVVMSample;
using System.Windows;
using System.Windows.Controls;
namespace Pelvera.FSMetaX
{
	public partial class FsMetaDataRequiredFileUI : Page, System.Windows.Markup.IComponentConnector
	{
		/// <summary>
		/// Groups the details list and saves the export list's current fields and count under the
		/// selected file type. It then selects the first export entry. Each saved list is replaced,
		/// never appended to, so calling this twice for the same type leaves the same result as
		/// calling it once.
		/// </summary>
		public void MoveRightSelectAll()
		{
			// GetDefaultView returns the one view WPF shares for this ItemsSource. The grouping
			// set below therefore shows in every control bound to that same source, not only in
			// DetailsListView. The cast assumes the default view is a CollectionView, and it
			// throws InvalidCastException if it is not.
			System.Windows.Data.CollectionView collectionView = (System.Windows.Data.CollectionView)System.Windows.Data.CollectionViewSource.GetDefaultView(this.DetailsListView.ItemsSource);
			System.Windows.Data.PropertyGroupDescription groupDescription = new System.Windows.Data.PropertyGroupDescription(MVVMSample.StringTable.GroupByPropertyName());
			// Clearing first keeps exactly one grouping level. Without it, each call would add
			// another PropertyGroupDescription, and the list would nest groups inside groups on
			// the same property.
			collectionView.GroupDescriptions.Clear();
			collectionView.GroupDescriptions.Add(groupDescription);
			// The key held in text decides which per-type list and count receive the copy. The
			// comparisons use string ==, which is ordinal and case-sensitive, so a key differing
			// only in case matches nothing.
			string text;
			// When SelectedComboBox is null, every branch is skipped and no list or count is
			// saved. The grouping above and the selection at the end still run.
			if ((text = this.SelectedComboBox) != null)
			{
				// The keys are tested in a fixed order and the first match wins. If two
				// StringTable entries ever returned the same text, only the earlier branch would
				// ever receive the data. A new file type needs a key here and a branch with its
				// own list and count.
				if (!(text == MVVMSample.StringTable.GeneralKey()))
				{
					if (!(text == MVVMSample.StringTable.DocKey()))
					{
						if (!(text == MVVMSample.StringTable.XlsKey()))
						{
							if (!(text == MVVMSample.StringTable.DocxKey()))
							{
								if (!(text == MVVMSample.StringTable.XlsxKey()))
								{
									if (!(text == MVVMSample.StringTable.PptKey()))
									{
										if (!(text == MVVMSample.StringTable.PptxKey()))
										{
											if (!(text == MVVMSample.StringTable.EmfKey()))
											{
												if (!(text == MVVMSample.StringTable.WmfKey()))
												{
													if (!(text == MVVMSample.StringTable.IcoKey()))
													{
														if (!(text == MVVMSample.StringTable.WmaKey()))
														{
															if (!(text == MVVMSample.StringTable.WmvKey()))
															{
																if (!(text == MVVMSample.StringTable.Mp3Key()))
																{
																	if (!(text == MVVMSample.StringTable.PdfKey()))
																	{
																		if (!(text == MVVMSample.StringTable.JpgKey()))
																		{
																			if (!(text == MVVMSample.StringTable.TifKey()))
																			{
																				if (!(text == MVVMSample.StringTable.StringAt1488Len8()))
																				{
																					if (!(text == MVVMSample.StringTable.StringAt1316Len8()))
																					{
																						if (!(text == MVVMSample.StringTable.StringAt1156Len8()))
																						{
																							if (!(text == MVVMSample.StringTable.StringAt204Len8()))
																							{
																								if (!(text == MVVMSample.StringTable.StringAt118Len8()))
																								{
																									if (!(text == MVVMSample.StringTable.StringAt5670Len8()))
																									{
																										if (!(text == MVVMSample.StringTable.StringAt15998Len8()))
																										{
																											if (!(text == MVVMSample.StringTable.StringAt2012Len8()))
																											{
																												if (!(text == MVVMSample.StringTable.StringAt1934Len6()))
																												{
																													if (!(text == MVVMSample.StringTable.StringAt5050Len10()))
																													{
																														if (!(text == MVVMSample.StringTable.StringAt13098Len10()))
																														{
																															if (!(text == MVVMSample.StringTable.StringAt5670Len10()))
																															{
																																if (!(text == MVVMSample.StringTable.StringAt4738Len10()))
																																{
																																	if (!(text == MVVMSample.StringTable.StringAt126Len8()))
																																	{
																																		if (!(text == MVVMSample.StringTable.StringAt3874Len8()))
																																		{
																																			if (!(text == MVVMSample.StringTable.StringAt3874Len10()))
																																			{
																																				if (!(text == MVVMSample.StringTable.StringAt4060Len10()))
																																				{
																																					if (!(text == MVVMSample.StringTable.StringAt14470Len10()))
																																					{
																																						if (!(text == MVVMSample.StringTable.StringAt3594Len10()))
																																						{
																																							if (!(text == MVVMSample.StringTable.StringAt4552Len10()))
																																							{
																																								if (!(text == MVVMSample.StringTable.StringAt15874Len8()))
																																								{
																																									if (!(text == MVVMSample.StringTable.StringAt15778Len8()))
																																									{
																																										if (!(text == MVVMSample.StringTable.StringAt15458Len8()))
																																										{
																																											if (!(text == MVVMSample.StringTable.StringAt15552Len8()))
																																											{
																																												if (!(text == MVVMSample.StringTable.StringAt12408Len8()))
																																												{
																																													if (!(text == MVVMSample.StringTable.StringAt3108Len8()))
																																													{
																																														if (!(text == MVVMSample.StringTable.StringAt12238Len8()))
																																														{
																																															if (!(text == MVVMSample.StringTable.StringAt2874Len8()))
																																															{
																																																if (!(text == MVVMSample.StringTable.StringAt5296Len8()))
																																																{
																																																	if (!(text == MVVMSample.StringTable.StringAt2592Len8()))
																																																	{
																																																		if (!(text == MVVMSample.StringTable.StringAt11196Len8()))
																																																		{
																																																			// This is the last key tested, and it has no else. A
																																																			// value that matches none of the keys saves nothing,
																																																			// leaves every stored list and count as it was, and
																																																			// still falls through to the selection at the end.
																																																			if (text == MVVMSample.StringTable.StringAt1024Len12())
																																																			{
																																																				// The count is read before the copy and comes from
																																																				// the same Items collection, so the saved count
																																																				// equals the number of entries copied. For example,
																																																				// 7 export fields give a count of 7 and a list of 7
																																																				// strings. If the export list is empty, the count is
																																																				// 0 and the saved list ends up empty.
																																																				this.ComboboxfolderRhs = this.ExportListView.Items.Count;
																																																				// The list is cleared before the copy so it holds
																																																				// exactly the current export fields. Without the
																																																				// clear, moving all fields across twice would store
																																																				// every field twice.
																																																				this.ExportListViewfolder.Clear();
																																																				// Each item is cast to string by the foreach. Any
																																																				// item in ExportListView.Items that is not a string
																																																				// throws InvalidCastException partway through the
																																																				// copy, after the count is already stored and the
																																																				// list already cleared. Changing Items during the
																																																				// loop also throws, because the enumerator is
																																																				// invalidated.
																																																				foreach (string current in this.ExportListView.Items)
																																																				{
																																																					this.ExportListViewfolder.Add(current);
																																																				}
																																																			}
																																																		}
																																																		else
																																																		{
																																																			// Same pattern as every branch: store the count,
																																																			// clear the list, then copy each item in its display
																																																			// order. Only the target fields differ.
																																																			this.ComboboxvssRhs = this.ExportListView.Items.Count;
																																																			this.ExportListViewvss.Clear();
																																																			foreach (string current2 in this.ExportListView.Items)
																																																			{
																																																				this.ExportListViewvss.Add(current2);
																																																			}
																																																		}
																																																	}
																																																	else
																																																	{
																																																		// The order inside a branch matters. The count is
																																																		// set first, so an exception during the copy leaves
																																																		// the count larger than the saved list.
																																																		this.ComboboxvsdRhs = this.ExportListView.Items.Count;
																																																		this.ExportListViewvsd.Clear();
																																																		foreach (string current3 in this.ExportListView.Items)
																																																		{
																																																			this.ExportListViewvsd.Add(current3);
																																																		}
																																																	}
																																																}
																																																else
																																																{
																																																	// The order of entries in ExportListView is kept in
																																																	// the saved list, because items are added one by one
																																																	// as enumerated.
																																																	this.ComboboxottRhs = this.ExportListView.Items.Count;
																																																	this.ExportListViewott.Clear();
																																																	foreach (string current4 in this.ExportListView.Items)
																																																	{
																																																		this.ExportListViewott.Add(current4);
																																																	}
																																																}
																																															}
																																															else
																																															{
																																																// The target fields are paired by branch. The count
																																																// and the list written here must belong to the same
																																																// file type as the key compared above. Swapping one
																																																// of them would desynchronise the count from its
																																																// list.
																																																this.ComboboxodsRhs = this.ExportListView.Items.Count;
																																																this.ExportListViewods.Clear();
																																																foreach (string current5 in this.ExportListView.Items)
																																																{
																																																	this.ExportListViewods.Add(current5);
																																																}
																																															}
																																														}
																																														else
																																														{
																																															this.ComboboxodpRhs = this.ExportListView.Items.Count;
																																															this.ExportListViewodp.Clear();
																																															foreach (string current6 in this.ExportListView.Items)
																																															{
																																																this.ExportListViewodp.Add(current6);
																																															}
																																														}
																																													}
																																													else
																																													{
																																														this.ComboboxodtRhs = this.ExportListView.Items.Count;
																																														this.ExportListViewodt.Clear();
																																														foreach (string current7 in this.ExportListView.Items)
																																														{
																																															this.ExportListViewodt.Add(current7);
																																														}
																																													}
																																												}
																																												else
																																												{
																																													this.ComboboxodgRhs = this.ExportListView.Items.Count;
																																													this.ExportListViewodg.Clear();
																																													foreach (string current8 in this.ExportListView.Items)
																																													{
																																														this.ExportListViewodg.Add(current8);
																																													}
																																												}
																																											}
																																											else
																																											{
																																												this.ComboboxxpsRhs = this.ExportListView.Items.Count;
																																												this.ExportListViewxps.Clear();
																																												foreach (string current9 in this.ExportListView.Items)
																																												{
																																													this.ExportListViewxps.Add(current9);
																																												}
																																											}
																																										}
																																										else
																																										{
																																											this.ComboboxzipRhs = this.ExportListView.Items.Count;
																																											this.ExportListViewzip.Clear();
																																											foreach (string current10 in this.ExportListView.Items)
																																											{
																																												this.ExportListViewzip.Add(current10);
																																											}
																																										}
																																									}
																																									else
																																									{
																																										this.ComboboxmhtRhs = this.ExportListView.Items.Count;
																																										this.ExportListViewmht.Clear();
																																										foreach (string current11 in this.ExportListView.Items)
																																										{
																																											this.ExportListViewmht.Add(current11);
																																										}
																																									}
																																								}
																																								else
																																								{
																																									this.ComboboxurlRhs = this.ExportListView.Items.Count;
																																									this.ExportListViewurl.Clear();
																																									foreach (string current12 in this.ExportListView.Items)
																																									{
																																										this.ExportListViewurl.Add(current12);
																																									}
																																								}
																																							}
																																							else
																																							{
																																								this.ComboboxxltmRhs = this.ExportListView.Items.Count;
																																								this.ExportListViewxltm.Clear();
																																								foreach (string current13 in this.ExportListView.Items)
																																								{
																																									this.ExportListViewxltm.Add(current13);
																																								}
																																							}
																																						}
																																						else
																																						{
																																							this.ComboboxxlsbRhs = this.ExportListView.Items.Count;
																																							this.ExportListViewxlsb.Clear();
																																							foreach (string current14 in this.ExportListView.Items)
																																							{
																																								this.ExportListViewxlsb.Add(current14);
																																							}
																																						}
																																					}
																																					else
																																					{
																																						this.ComboboxxlsmRhs = this.ExportListView.Items.Count;
																																						this.ExportListViewxlsm.Clear();
																																						foreach (string current15 in this.ExportListView.Items)
																																						{
																																							this.ExportListViewxlsm.Add(current15);
																																						}
																																					}
																																				}
																																				else
																																				{
																																					this.ComboboxdocmRhs = this.ExportListView.Items.Count;
																																					this.ExportListViewdocm.Clear();
																																					foreach (string current16 in this.ExportListView.Items)
																																					{
																																						this.ExportListViewdocm.Add(current16);
																																					}
																																				}
																																			}
																																			else
																																			{
																																				this.ComboboxdotmRhs = this.ExportListView.Items.Count;
																																				this.ExportListViewdotm.Clear();
																																				foreach (string current17 in this.ExportListView.Items)
																																				{
																																					this.ExportListViewdotm.Add(current17);
																																				}
																																			}
																																		}
																																		else
																																		{
																																			// Each branch is the else of the comparison whose
																																			// key it serves, so the branches appear in the
																																			// reverse of the order in which their keys are
																																			// tested.
																																			this.ComboboxdotRhs = this.ExportListView.Items.Count;
																																			this.ExportListViewdot.Clear();
																																			foreach (string current18 in this.ExportListView.Items)
																																			{
																																				this.ExportListViewdot.Add(current18);
																																			}
																																		}
																																	}
																																	else
																																	{
																																		this.ComboboxpotRhs = this.ExportListView.Items.Count;
																																		this.ExportListViewpot.Clear();
																																		foreach (string current19 in this.ExportListView.Items)
																																		{
																																			this.ExportListViewpot.Add(current19);
																																		}
																																	}
																																}
																																else
																																{
																																	this.ComboboxxltxRhs = this.ExportListView.Items.Count;
																																	this.ExportListViewxltx.Clear();
																																	foreach (string current20 in this.ExportListView.Items)
																																	{
																																		this.ExportListViewxltx.Add(current20);
																																	}
																																}
																															}
																															else
																															{
																																this.ComboboxppsxRhs = this.ExportListView.Items.Count;
																																this.ExportListViewppsx.Clear();
																																foreach (string current21 in this.ExportListView.Items)
																																{
																																	this.ExportListViewppsx.Add(current21);
																																}
																															}
																														}
																														else
																														{
																															this.ComboboxdotxRhs = this.ExportListView.Items.Count;
																															this.ExportListViewdotx.Clear();
																															foreach (string current22 in this.ExportListView.Items)
																															{
																																this.ExportListViewdotx.Add(current22);
																															}
																														}
																													}
																													else
																													{
																														this.ComboboxpotxRhs = this.ExportListView.Items.Count;
																														this.ExportListViewpotx.Clear();
																														foreach (string current23 in this.ExportListView.Items)
																														{
																															this.ExportListViewpotx.Add(current23);
																														}
																													}
																												}
																												else
																												{
																													this.ComboboxaiRhs = this.ExportListView.Items.Count;
																													this.ExportListViewai.Clear();
																													foreach (string current24 in this.ExportListView.Items)
																													{
																														this.ExportListViewai.Add(current24);
																													}
																												}
																											}
																											else
																											{
																												this.ComboboxpsdRhs = this.ExportListView.Items.Count;
																												this.ExportListViewpsd.Clear();
																												foreach (string current25 in this.ExportListView.Items)
																												{
																													this.ExportListViewpsd.Add(current25);
																												}
																											}
																										}
																										else
																										{
																											this.ComboboxoftRhs = this.ExportListView.Items.Count;
																											this.ExportListViewoft.Clear();
																											foreach (string current26 in this.ExportListView.Items)
																											{
																												this.ExportListViewoft.Add(current26);
																											}
																										}
																									}
																									else
																									{
																										this.ComboboxppsRhs = this.ExportListView.Items.Count;
																										this.ExportListViewpps.Clear();
																										foreach (string current27 in this.ExportListView.Items)
																										{
																											this.ExportListViewpps.Add(current27);
																										}
																									}
																								}
																								else
																								{
																									this.ComboboxmsgRhs = this.ExportListView.Items.Count;
																									this.ExportListViewmsg.Clear();
																									foreach (string current28 in this.ExportListView.Items)
																									{
																										this.ExportListViewmsg.Add(current28);
																									}
																								}
																							}
																							else
																							{
																								this.ComboboxemlRhs = this.ExportListView.Items.Count;
																								this.ExportListVieweml.Clear();
																								foreach (string current29 in this.ExportListView.Items)
																								{
																									this.ExportListVieweml.Add(current29);
																								}
																							}
																						}
																						else
																						{
																							this.ComboboxbmpRhs = this.ExportListView.Items.Count;
																							this.ExportListViewbmp.Clear();
																							foreach (string current30 in this.ExportListView.Items)
																							{
																								this.ExportListViewbmp.Add(current30);
																							}
																						}
																					}
																					else
																					{
																						this.ComboboxgifRhs = this.ExportListView.Items.Count;
																						this.ExportListViewgif.Clear();
																						foreach (string current31 in this.ExportListView.Items)
																						{
																							this.ExportListViewgif.Add(current31);
																						}
																					}
																				}
																				else
																				{
																					this.ComboboxpngRhs = this.ExportListView.Items.Count;
																					this.ExportListViewpng.Clear();
																					foreach (string current32 in this.ExportListView.Items)
																					{
																						this.ExportListViewpng.Add(current32);
																					}
																				}
																			}
																			else
																			{
																				this.ComboboxtifRhs = this.ExportListView.Items.Count;
																				this.ExportListViewtif.Clear();
																				foreach (string current33 in this.ExportListView.Items)
																				{
																					this.ExportListViewtif.Add(current33);
																				}
																			}
																		}
																		else
																		{
																			this.ComboboxjpgRhs = this.ExportListView.Items.Count;
																			this.ExportListViewjpg.Clear();
																			foreach (string current34 in this.ExportListView.Items)
																			{
																				this.ExportListViewjpg.Add(current34);
																			}
																		}
																	}
																	else
																	{
																		this.ComboboxpdfRhs = this.ExportListView.Items.Count;
																		this.ExportListViewpdf.Clear();
																		foreach (string current35 in this.ExportListView.Items)
																		{
																			this.ExportListViewpdf.Add(current35);
																		}
																	}
																}
																else
																{
																	this.Comboboxmp3Rhs = this.ExportListView.Items.Count;
																	this.ExportListViewmp3.Clear();
																	foreach (string current36 in this.ExportListView.Items)
																	{
																		this.ExportListViewmp3.Add(current36);
																	}
																}
															}
															else
															{
																this.ComboboxwmvRhs = this.ExportListView.Items.Count;
																this.ExportListViewwmv.Clear();
																foreach (string current37 in this.ExportListView.Items)
																{
																	this.ExportListViewwmv.Add(current37);
																}
															}
														}
														else
														{
															this.ComboboxwmaRhs = this.ExportListView.Items.Count;
															this.ExportListViewwma.Clear();
															foreach (string current38 in this.ExportListView.Items)
															{
																this.ExportListViewwma.Add(current38);
															}
														}
													}
													else
													{
														this.ComboboxicoRhs = this.ExportListView.Items.Count;
														this.ExportListViewico.Clear();
														foreach (string current39 in this.ExportListView.Items)
														{
															this.ExportListViewico.Add(current39);
														}
													}
												}
												else
												{
													this.ComboboxwmfRhs = this.ExportListView.Items.Count;
													this.ExportListViewwmf.Clear();
													foreach (string current40 in this.ExportListView.Items)
													{
														this.ExportListViewwmf.Add(current40);
													}
												}
											}
											else
											{
												this.ComboboxemfRhs = this.ExportListView.Items.Count;
												this.ExportListViewemf.Clear();
												foreach (string current41 in this.ExportListView.Items)
												{
													this.ExportListViewemf.Add(current41);
												}
											}
										}
										else
										{
											this.ComboboxpptxRhs = this.ExportListView.Items.Count;
											this.ExportListViewpptx.Clear();
											foreach (string current42 in this.ExportListView.Items)
											{
												this.ExportListViewpptx.Add(current42);
											}
										}
									}
									else
									{
										this.ComboboxpptRhs = this.ExportListView.Items.Count;
										this.ExportListViewppt.Clear();
										foreach (string current43 in this.ExportListView.Items)
										{
											this.ExportListViewppt.Add(current43);
										}
									}
								}
								else
								{
									this.ComboboxxlsxRhs = this.ExportListView.Items.Count;
									this.ExportListViewxlsx.Clear();
									foreach (string current44 in this.ExportListView.Items)
									{
										this.ExportListViewxlsx.Add(current44);
									}
								}
							}
							else
							{
								this.ComboboxdocxRhs = this.ExportListView.Items.Count;
								this.ExportListViewdocx.Clear();
								foreach (string current45 in this.ExportListView.Items)
								{
									this.ExportListViewdocx.Add(current45);
								}
							}
						}
						else
						{
							// The field casing here (ComboboxXlsRhs) differs from the list name
							// (ExportListViewxls). The pairing comes from this branch, not from
							// matching names, so rename with care.
							this.ComboboxXlsRhs = this.ExportListView.Items.Count;
							this.ExportListViewxls.Clear();
							foreach (string current46 in this.ExportListView.Items)
							{
								this.ExportListViewxls.Add(current46);
							}
						}
					}
					else
					{
						// This branch runs for the second key tested. Like the others, it replaces
						// the saved list wholesale with the current export entries.
						this.ComboboxDocRhs = this.ExportListView.Items.Count;
						this.ExportListViewdoc.Clear();
						foreach (string current47 in this.ExportListView.Items)
						{
							this.ExportListViewdoc.Add(current47);
						}
					}
				}
				else
				{
					// This branch runs when the first key tested matches. Its count and list are
					// written, and no other type's data is touched.
					this.ComboboxGeneralRhs = this.ExportListView.Items.Count;
					this.ExportListViewGeneral.Clear();
					foreach (string current48 in this.ExportListView.Items)
					{
						this.ExportListViewGeneral.Add(current48);
					}
				}
			}
			// This runs after every path, including a null key or an unmatched key, so the first
			// export entry is selected even when nothing was saved. Assigning SelectedIndex can
			// raise the list's selection-changed handling, and this happens after the saved data
			// is already updated.
			this.ExportListView.SelectedIndex = 0;
		}
	}
}
