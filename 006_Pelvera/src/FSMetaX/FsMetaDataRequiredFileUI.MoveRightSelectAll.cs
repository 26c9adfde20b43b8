/*
 * Copies every entry currently shown in ExportListView into one per-type list field, picked by the
 * text in SelectedComboBox, and stores how many entries there were in the matching Rhs count
 * field. First it regroups the default collection view of DetailsListView by a single property
 * whose name comes from StringTable. Then it reads SelectedComboBox once and tests it against a
 * long chain of StringTable keys, and only the first key that matches fills its list and count.
 * The lists and counts are fields of the partial page class, so each call replaces the saved
 * snapshot for one type and leaves every other type untouched. On every path the call ends by
 * selecting the first row of ExportListView.
 */
using MVVMSample;
using System.Windows;
using System.Windows.Controls;
namespace Pelvera.FSMetaX
{
	public partial class FsMetaDataRequiredFileUI : Page, System.Windows.Markup.IComponentConnector
	{
		/// <summary>
		/// Takes no arguments and returns nothing, because all of its work changes the page's
		/// fields and controls. It must run on the thread that owns those WPF controls, as any
		/// access to ExportListView or DetailsListView must.
		/// </summary>
		public void MoveRightSelectAll()
		{
			// The explicit cast needs the default view of DetailsListView.ItemsSource to be a
			// CollectionView. A view of any other ICollectionView type throws InvalidCastException
			// here, before any grouping is changed or any list is copied.
			System.Windows.Data.CollectionView collectionView = (System.Windows.Data.CollectionView)System.Windows.Data.CollectionViewSource.GetDefaultView(this.DetailsListView.ItemsSource);
			// The grouping key is the property name returned by StringTable.GroupByPropertyName(),
			// so rows in DetailsListView are grouped by the value of that property on each item.
			System.Windows.Data.PropertyGroupDescription groupDescription = new System.Windows.Data.PropertyGroupDescription(MVVMSample.StringTable.GroupByPropertyName());
			// Clearing first keeps exactly one group description on the view. Without it, each
			// call would add one more level of grouping on the same property, so three calls would
			// give three nested, identical group levels.
			collectionView.GroupDescriptions.Clear();
			// Adding the description makes the view refresh its grouping, so DetailsListView shows
			// the new grouped layout before any export list is copied.
			collectionView.GroupDescriptions.Add(groupDescription);
			string text;
			// text is read once, so every comparison below sees the same value even if the
			// property changes. When SelectedComboBox is null, no list is copied and control goes
			// straight to the final SelectedIndex reset.
			if ((text = this.SelectedComboBox) != null)
			{
				// Each test in this chain is an ordinal, case-sensitive string equality. The else
				// block of each test is its match branch, so the first key equal to text decides
				// the branch. A text that matches no key, the innermost positive test included,
				// copies nothing.
				if (!(text == MVVMSample.StringTable.GeneralKey()))
				{
					// A match on DocKey() fills ComboboxDocRhs and ExportListViewdoc further down;
					// all earlier keys have already been ruled out at this depth.
					if (!(text == MVVMSample.StringTable.DocKey()))
					{
						// The tests run in the written order, so a text matching XlsKey() costs
						// three comparisons: General, Doc and then Xls.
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
											// From here the keys pair with image and media fields.
											// Which key fills which fields is set only by how the
											// else blocks nest, so a new key needs its else block
											// at the matching depth.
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
																				// A match on StringAt1488Len8() reaches the block
																				// that fills ComboboxpngRhs and ExportListViewpng.
																				// Each later StringAt key likewise pairs with the
																				// fields in the else block at its own depth.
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
																												// StringAt1934Len6() is matched against the fields
																												// ComboboxaiRhs and ExportListViewai in the else
																												// block at this depth.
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
																																								// A match on StringAt15874Len8() fills
																																								// ComboboxurlRhs and ExportListViewurl.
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
																																																			// The innermost test is the only one written as a
																																																			// positive check. A match fills the folder fields,
																																																			// and a miss here is the point where an unknown text
																																																			// falls through with nothing copied.
																																																			if (text == MVVMSample.StringTable.StringAt1024Len12())
																																																			{
																																																				// The count is taken before the list is cleared and
																																																				// refilled. If every item is a string,
																																																				// ComboboxfolderRhs equals the number of entries
																																																				// copied; for example, 4 items in ExportListView
																																																				// give 4 here and four names in the list.
																																																				this.ComboboxfolderRhs = this.ExportListView.Items.Count;
																																																				this.ExportListViewfolder.Clear();
																																																				// The foreach casts each item to string. A
																																																				// non-string item throws InvalidCastException
																																																				// partway through, which leaves ExportListViewfolder
																																																				// partly filled while ComboboxfolderRhs already
																																																				// holds the full count.
																																																				foreach (string propertyName in this.ExportListView.Items)
																																																				{
																																																					this.ExportListViewfolder.Add(propertyName);
																																																				}
																																																			}
																																																		}
																																																		else
																																																		{
																																																			// Reached only when text equals StringAt11196Len8().
																																																			// ComboboxvssRhs records the item count of
																																																			// ExportListView at this moment.
																																																			this.ComboboxvssRhs = this.ExportListView.Items.Count;
																																																			// Clearing first makes the copy a replacement and
																																																			// not an append. A second call with 2 items leaves
																																																			// exactly 2 entries, not the earlier entries plus 2.
																																																			this.ExportListViewvss.Clear();
																																																			foreach (string propertyName in this.ExportListView.Items)
																																																			{
																																																				this.ExportListViewvss.Add(propertyName);
																																																			}
																																																		}
																																																	}
																																																	else
																																																	{
																																																		// Reached when text equals StringAt2592Len8().
																																																		// ComboboxvsdRhs and ExportListViewvsd are
																																																		// overwritten together, so after the call they
																																																		// describe the same snapshot.
																																																		this.ComboboxvsdRhs = this.ExportListView.Items.Count;
																																																		this.ExportListViewvsd.Clear();
																																																		foreach (string propertyName in this.ExportListView.Items)
																																																		{
																																																			this.ExportListViewvsd.Add(propertyName);
																																																		}
																																																	}
																																																}
																																																else
																																																{
																																																	// For StringAt5296Len8(), ComboboxottRhs receives
																																																	// the count. With 0 items it becomes 0 and
																																																	// ExportListViewott is left empty after the Clear.
																																																	this.ComboboxottRhs = this.ExportListView.Items.Count;
																																																	this.ExportListViewott.Clear();
																																																	foreach (string propertyName in this.ExportListView.Items)
																																																	{
																																																		this.ExportListViewott.Add(propertyName);
																																																	}
																																																}
																																															}
																																															else
																																															{
																																																// For StringAt2874Len8(), the ods pair is refreshed.
																																																// Duplicate names in ExportListView are copied as
																																																// they are, so the count and the list both include
																																																// them.
																																																this.ComboboxodsRhs = this.ExportListView.Items.Count;
																																																this.ExportListViewods.Clear();
																																																foreach (string propertyName in this.ExportListView.Items)
																																																{
																																																	// Items are added in the order ExportListView
																																																	// enumerates them, so ExportListViewods keeps the
																																																	// on-screen order.
																																																	this.ExportListViewods.Add(propertyName);
																																																}
																																															}
																																														}
																																														else
																																														{
																																															// For StringAt12238Len8(), ComboboxodpRhs takes the
																																															// count taken before copying starts.
																																															this.ComboboxodpRhs = this.ExportListView.Items.Count;
																																															this.ExportListViewodp.Clear();
																																															foreach (string propertyName in this.ExportListView.Items)
																																															{
																																																this.ExportListViewodp.Add(propertyName);
																																															}
																																														}
																																													}
																																													else
																																													{
																																														// For StringAt3108Len8(), the odt count and list are
																																														// replaced; the fields of every other type keep
																																														// their earlier values.
																																														this.ComboboxodtRhs = this.ExportListView.Items.Count;
																																														this.ExportListViewodt.Clear();
																																														foreach (string propertyName in this.ExportListView.Items)
																																														{
																																															this.ExportListViewodt.Add(propertyName);
																																														}
																																													}
																																												}
																																												else
																																												{
																																													// For StringAt12408Len8(), the odg fields receive
																																													// the snapshot; 5 visible items give ComboboxodgRhs
																																													// 5 and five names.
																																													this.ComboboxodgRhs = this.ExportListView.Items.Count;
																																													this.ExportListViewodg.Clear();
																																													foreach (string propertyName in this.ExportListView.Items)
																																													{
																																														this.ExportListViewodg.Add(propertyName);
																																													}
																																												}
																																											}
																																											else
																																											{
																																												// For StringAt15552Len8(), the xps fields are
																																												// refilled from ExportListView.
																																												this.ComboboxxpsRhs = this.ExportListView.Items.Count;
																																												this.ExportListViewxps.Clear();
																																												foreach (string propertyName in this.ExportListView.Items)
																																												{
																																													this.ExportListViewxps.Add(propertyName);
																																												}
																																											}
																																										}
																																										else
																																										{
																																											// For StringAt15458Len8(), ComboboxzipRhs and
																																											// ExportListViewzip take the current items.
																																											this.ComboboxzipRhs = this.ExportListView.Items.Count;
																																											this.ExportListViewzip.Clear();
																																											foreach (string propertyName in this.ExportListView.Items)
																																											{
																																												this.ExportListViewzip.Add(propertyName);
																																											}
																																										}
																																									}
																																									else
																																									{
																																										// For StringAt15778Len8(), the mht pair is updated;
																																										// the mht fields are written only when text equals
																																										// this key.
																																										this.ComboboxmhtRhs = this.ExportListView.Items.Count;
																																										this.ExportListViewmht.Clear();
																																										foreach (string propertyName in this.ExportListView.Items)
																																										{
																																											this.ExportListViewmht.Add(propertyName);
																																										}
																																									}
																																								}
																																								else
																																								{
																																									// For StringAt15874Len8(), the url fields are
																																									// overwritten with the current contents of
																																									// ExportListView.
																																									this.ComboboxurlRhs = this.ExportListView.Items.Count;
																																									this.ExportListViewurl.Clear();
																																									foreach (string propertyName in this.ExportListView.Items)
																																									{
																																										this.ExportListViewurl.Add(propertyName);
																																									}
																																								}
																																							}
																																							else
																																							{
																																								// For StringAt4552Len10(), ComboboxxltmRhs takes the
																																								// count and ExportListViewxltm the names.
																																								this.ComboboxxltmRhs = this.ExportListView.Items.Count;
																																								this.ExportListViewxltm.Clear();
																																								foreach (string propertyName in this.ExportListView.Items)
																																								{
																																									this.ExportListViewxltm.Add(propertyName);
																																								}
																																							}
																																						}
																																						else
																																						{
																																							// For StringAt3594Len10(), the xlsb fields are
																																							// refilled; any earlier xlsb snapshot is discarded
																																							// by the Clear below.
																																							this.ComboboxxlsbRhs = this.ExportListView.Items.Count;
																																							this.ExportListViewxlsb.Clear();
																																							foreach (string propertyName in this.ExportListView.Items)
																																							{
																																								this.ExportListViewxlsb.Add(propertyName);
																																							}
																																						}
																																					}
																																					else
																																					{
																																						// For StringAt14470Len10(), the xlsm count and list
																																						// are replaced with the contents of ExportListView.
																																						this.ComboboxxlsmRhs = this.ExportListView.Items.Count;
																																						this.ExportListViewxlsm.Clear();
																																						foreach (string propertyName in this.ExportListView.Items)
																																						{
																																							this.ExportListViewxlsm.Add(propertyName);
																																						}
																																					}
																																				}
																																				else
																																				{
																																					// For StringAt4060Len10(), the docm pair receives
																																					// the snapshot.
																																					this.ComboboxdocmRhs = this.ExportListView.Items.Count;
																																					this.ExportListViewdocm.Clear();
																																					foreach (string propertyName in this.ExportListView.Items)
																																					{
																																						this.ExportListViewdocm.Add(propertyName);
																																					}
																																				}
																																			}
																																			else
																																			{
																																				// For StringAt3874Len10(), the dotm fields are
																																				// filled. This key differs from the dot key below
																																				// only in the method that supplies it, and the two
																																				// route to separate fields.
																																				this.ComboboxdotmRhs = this.ExportListView.Items.Count;
																																				this.ExportListViewdotm.Clear();
																																				foreach (string propertyName in this.ExportListView.Items)
																																				{
																																					this.ExportListViewdotm.Add(propertyName);
																																				}
																																			}
																																		}
																																		else
																																		{
																																			// For StringAt3874Len8(), ComboboxdotRhs and
																																			// ExportListViewdot are refreshed.
																																			this.ComboboxdotRhs = this.ExportListView.Items.Count;
																																			this.ExportListViewdot.Clear();
																																			foreach (string propertyName in this.ExportListView.Items)
																																			{
																																				this.ExportListViewdot.Add(propertyName);
																																			}
																																		}
																																	}
																																	else
																																	{
																																		// For StringAt126Len8(), the pot fields take the
																																		// current item count and names.
																																		this.ComboboxpotRhs = this.ExportListView.Items.Count;
																																		this.ExportListViewpot.Clear();
																																		foreach (string propertyName in this.ExportListView.Items)
																																		{
																																			this.ExportListViewpot.Add(propertyName);
																																		}
																																	}
																																}
																																else
																																{
																																	// For StringAt4738Len10(), the xltx pair is
																																	// overwritten.
																																	this.ComboboxxltxRhs = this.ExportListView.Items.Count;
																																	this.ExportListViewxltx.Clear();
																																	foreach (string propertyName in this.ExportListView.Items)
																																	{
																																		this.ExportListViewxltx.Add(propertyName);
																																	}
																																}
																															}
																															else
																															{
																																// For StringAt5670Len10(), the ppsx fields are
																																// filled. StringAt5670Len8() is tested earlier in
																																// the chain and fills the separate pps fields.
																																this.ComboboxppsxRhs = this.ExportListView.Items.Count;
																																this.ExportListViewppsx.Clear();
																																foreach (string propertyName in this.ExportListView.Items)
																																{
																																	this.ExportListViewppsx.Add(propertyName);
																																}
																															}
																														}
																														else
																														{
																															// For StringAt13098Len10(), ComboboxdotxRhs and
																															// ExportListViewdotx receive the snapshot.
																															this.ComboboxdotxRhs = this.ExportListView.Items.Count;
																															this.ExportListViewdotx.Clear();
																															foreach (string propertyName in this.ExportListView.Items)
																															{
																																this.ExportListViewdotx.Add(propertyName);
																															}
																														}
																													}
																													else
																													{
																														// For StringAt5050Len10(), the potx fields are
																														// refilled from ExportListView.
																														this.ComboboxpotxRhs = this.ExportListView.Items.Count;
																														this.ExportListViewpotx.Clear();
																														foreach (string propertyName in this.ExportListView.Items)
																														{
																															this.ExportListViewpotx.Add(propertyName);
																														}
																													}
																												}
																												else
																												{
																													// For StringAt1934Len6(), the ai count and list are
																													// replaced.
																													this.ComboboxaiRhs = this.ExportListView.Items.Count;
																													this.ExportListViewai.Clear();
																													foreach (string propertyName in this.ExportListView.Items)
																													{
																														this.ExportListViewai.Add(propertyName);
																													}
																												}
																											}
																											else
																											{
																												// For StringAt2012Len8(), ComboboxpsdRhs takes the
																												// count and ExportListViewpsd the names.
																												this.ComboboxpsdRhs = this.ExportListView.Items.Count;
																												this.ExportListViewpsd.Clear();
																												foreach (string propertyName in this.ExportListView.Items)
																												{
																													this.ExportListViewpsd.Add(propertyName);
																												}
																											}
																										}
																										else
																										{
																											// For StringAt15998Len8(), the oft pair is updated.
																											this.ComboboxoftRhs = this.ExportListView.Items.Count;
																											this.ExportListViewoft.Clear();
																											foreach (string propertyName in this.ExportListView.Items)
																											{
																												this.ExportListViewoft.Add(propertyName);
																											}
																										}
																									}
																									else
																									{
																										// For StringAt5670Len8(), the pps fields receive the
																										// current items; with 3 items, ComboboxppsRhs is 3.
																										this.ComboboxppsRhs = this.ExportListView.Items.Count;
																										this.ExportListViewpps.Clear();
																										foreach (string propertyName in this.ExportListView.Items)
																										{
																											this.ExportListViewpps.Add(propertyName);
																										}
																									}
																								}
																								else
																								{
																									// For StringAt118Len8(), the msg fields are
																									// refilled.
																									this.ComboboxmsgRhs = this.ExportListView.Items.Count;
																									this.ExportListViewmsg.Clear();
																									foreach (string propertyName in this.ExportListView.Items)
																									{
																										this.ExportListViewmsg.Add(propertyName);
																									}
																								}
																							}
																							else
																							{
																								// For StringAt204Len8(), ComboboxemlRhs and
																								// ExportListVieweml take the snapshot.
																								this.ComboboxemlRhs = this.ExportListView.Items.Count;
																								this.ExportListVieweml.Clear();
																								foreach (string propertyName in this.ExportListView.Items)
																								{
																									this.ExportListVieweml.Add(propertyName);
																								}
																							}
																						}
																						else
																						{
																							// For StringAt1156Len8(), the bmp pair is
																							// overwritten.
																							this.ComboboxbmpRhs = this.ExportListView.Items.Count;
																							this.ExportListViewbmp.Clear();
																							foreach (string propertyName in this.ExportListView.Items)
																							{
																								this.ExportListViewbmp.Add(propertyName);
																							}
																						}
																					}
																					else
																					{
																						// For StringAt1316Len8(), the gif fields are filled
																						// from ExportListView.
																						this.ComboboxgifRhs = this.ExportListView.Items.Count;
																						this.ExportListViewgif.Clear();
																						foreach (string propertyName in this.ExportListView.Items)
																						{
																							this.ExportListViewgif.Add(propertyName);
																						}
																					}
																				}
																				else
																				{
																					// For StringAt1488Len8(), ComboboxpngRhs records the
																					// count before ExportListViewpng is cleared and
																					// refilled.
																					this.ComboboxpngRhs = this.ExportListView.Items.Count;
																					this.ExportListViewpng.Clear();
																					foreach (string propertyName in this.ExportListView.Items)
																					{
																						this.ExportListViewpng.Add(propertyName);
																					}
																				}
																			}
																			else
																			{
																				// Reached when text equals TifKey(), after fifteen
																				// earlier keys have failed to match.
																				this.ComboboxtifRhs = this.ExportListView.Items.Count;
																				this.ExportListViewtif.Clear();
																				foreach (string propertyName in this.ExportListView.Items)
																				{
																					this.ExportListViewtif.Add(propertyName);
																				}
																			}
																		}
																		else
																		{
																			// Reached when text equals JpgKey(); the jpg count
																			// and list are replaced together.
																			this.ComboboxjpgRhs = this.ExportListView.Items.Count;
																			this.ExportListViewjpg.Clear();
																			foreach (string propertyName in this.ExportListView.Items)
																			{
																				this.ExportListViewjpg.Add(propertyName);
																			}
																		}
																	}
																	else
																	{
																		// Reached for PdfKey(); ComboboxpdfRhs takes the
																		// item count and ExportListViewpdf the names.
																		this.ComboboxpdfRhs = this.ExportListView.Items.Count;
																		this.ExportListViewpdf.Clear();
																		foreach (string propertyName in this.ExportListView.Items)
																		{
																			this.ExportListViewpdf.Add(propertyName);
																		}
																	}
																}
																else
																{
																	// Reached for Mp3Key(); the mp3 fields receive the
																	// snapshot.
																	this.Comboboxmp3Rhs = this.ExportListView.Items.Count;
																	this.ExportListViewmp3.Clear();
																	foreach (string propertyName in this.ExportListView.Items)
																	{
																		this.ExportListViewmp3.Add(propertyName);
																	}
																}
															}
															else
															{
																// Reached for WmvKey(); the wmv pair is refreshed.
																this.ComboboxwmvRhs = this.ExportListView.Items.Count;
																this.ExportListViewwmv.Clear();
																foreach (string propertyName in this.ExportListView.Items)
																{
																	this.ExportListViewwmv.Add(propertyName);
																}
															}
														}
														else
														{
															// Reached for WmaKey(); ComboboxwmaRhs and
															// ExportListViewwma are overwritten.
															this.ComboboxwmaRhs = this.ExportListView.Items.Count;
															this.ExportListViewwma.Clear();
															foreach (string propertyName in this.ExportListView.Items)
															{
																this.ExportListViewwma.Add(propertyName);
															}
														}
													}
													else
													{
														// Reached for IcoKey(); the ico fields take the
														// current items.
														this.ComboboxicoRhs = this.ExportListView.Items.Count;
														this.ExportListViewico.Clear();
														foreach (string propertyName in this.ExportListView.Items)
														{
															this.ExportListViewico.Add(propertyName);
														}
													}
												}
												else
												{
													// Reached for WmfKey(); the wmf count and list are
													// replaced.
													this.ComboboxwmfRhs = this.ExportListView.Items.Count;
													this.ExportListViewwmf.Clear();
													foreach (string propertyName in this.ExportListView.Items)
													{
														this.ExportListViewwmf.Add(propertyName);
													}
												}
											}
											else
											{
												// Reached for EmfKey(); the emf fields receive the
												// snapshot.
												this.ComboboxemfRhs = this.ExportListView.Items.Count;
												this.ExportListViewemf.Clear();
												foreach (string propertyName in this.ExportListView.Items)
												{
													this.ExportListViewemf.Add(propertyName);
												}
											}
										}
										else
										{
											// Reached for PptxKey(); ComboboxpptxRhs takes the
											// count and ExportListViewpptx the names.
											this.ComboboxpptxRhs = this.ExportListView.Items.Count;
											this.ExportListViewpptx.Clear();
											foreach (string propertyName in this.ExportListView.Items)
											{
												this.ExportListViewpptx.Add(propertyName);
											}
										}
									}
									else
									{
										// Reached for PptKey(); the ppt pair is refilled.
										this.ComboboxpptRhs = this.ExportListView.Items.Count;
										this.ExportListViewppt.Clear();
										foreach (string propertyName in this.ExportListView.Items)
										{
											this.ExportListViewppt.Add(propertyName);
										}
									}
								}
								else
								{
									// Reached for XlsxKey(); the xlsx fields are overwritten.
									this.ComboboxxlsxRhs = this.ExportListView.Items.Count;
									this.ExportListViewxlsx.Clear();
									foreach (string propertyName in this.ExportListView.Items)
									{
										this.ExportListViewxlsx.Add(propertyName);
									}
								}
							}
							else
							{
								// Reached for DocxKey(); the docx count and list take the current
								// items.
								this.ComboboxdocxRhs = this.ExportListView.Items.Count;
								this.ExportListViewdocx.Clear();
								foreach (string propertyName in this.ExportListView.Items)
								{
									this.ExportListViewdocx.Add(propertyName);
								}
							}
						}
						else
						{
							// Reached for XlsKey(). The count field name is spelled
							// ComboboxXlsRhs, with a capital X, while the list field is
							// ExportListViewxls.
							this.ComboboxXlsRhs = this.ExportListView.Items.Count;
							this.ExportListViewxls.Clear();
							foreach (string propertyName in this.ExportListView.Items)
							{
								this.ExportListViewxls.Add(propertyName);
							}
						}
					}
					else
					{
						// Reached for DocKey(). As in the Xls branch, the count field is spelled
						// ComboboxDocRhs while the list is ExportListViewdoc.
						this.ComboboxDocRhs = this.ExportListView.Items.Count;
						this.ExportListViewdoc.Clear();
						foreach (string propertyName in this.ExportListView.Items)
						{
							this.ExportListViewdoc.Add(propertyName);
						}
					}
				}
				else
				{
					// Reached when text equals GeneralKey(), which is the first test and needs
					// only one comparison. ComboboxGeneralRhs takes the count and
					// ExportListViewGeneral the names.
					this.ComboboxGeneralRhs = this.ExportListView.Items.Count;
					this.ExportListViewGeneral.Clear();
					foreach (string propertyName in this.ExportListView.Items)
					{
						// As in every branch, each item is cast to string as it is copied, so
						// ExportListView must hold only strings for the copy to finish.
						this.ExportListViewGeneral.Add(propertyName);
					}
				}
			}
			// Runs on every path, including a null or unmatched SelectedComboBox, so after each
			// call the first row of ExportListView is selected, whichever list was filled or none.
			this.ExportListView.SelectedIndex = 0;
		}
	}
}
