/*
 * Rewrites lookup-style metadata values so they point at lists and items that exist in the target
 * site. A list reference, a braced comma list of key:value pairs, has its last pair's GUID
 * remapped in three stages: the mapped source-to-target cache, then a title match in the all-lists
 * cache, then a title query against the target site. When a stage succeeds, the second pair's
 * value also becomes the matching parent web ID. A single lookup value is turned into an item ID
 * and the item is bound through the owning interpreter. Both interpreters write their outcome to
 * the first property and first field of the shared Result.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Schemas.DeploymentManifest;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public sealed partial class SPMetadataInterpreter
    {
        private partial class ListReferenceInterpreter : InterpreterBase
        {
            /// <summary>
            /// Runs two queries against the target site, one filling Title and ListId and one
            /// filling ServerRelativeUrl. If several nodes match, the last one wins. On any
            /// exception the error is logged and the partly filled object is returned, so callers
            /// must test ListId rather than expect an exception.
            /// </summary>
            private async Task<SPListInformation> GetTargetListInformationAsync (string TargetUrl, string title)
            {
                SPListInformation listInformation = new SPListInformation ();
                try {
                    XPathDocument xpathDocument = await SPOnlineClaimsContext.CurrentContext.GetDocumentAsync (string.Format (Pelvera.DocKIT.UX.View.ata.hmy (), TargetUrl, title), true);
                    foreach (XPathNavigator navigator in xpathDocument.CreateNavigator ().Select (Pelvera.DocKIT.UX.View.ata.к (), SPOnlineClaimsContext.DefaultNamespaces)) {
                        listInformation.Title = navigator.SelectSingleNode (Pelvera.DocKIT.UX.View.ata.hmv (), SPOnlineClaimsContext.DefaultNamespaces).Value;
                        listInformation.ListId = navigator.SelectSingleNode (Pelvera.DocKIT.UX.View.ata.с (), SPOnlineClaimsContext.DefaultNamespaces).Value;
                    }
                    xpathDocument = await SPOnlineClaimsContext.CurrentContext.GetDocumentAsync (string.Format (Pelvera.DocKIT.UX.View.ata.hmw (), TargetUrl, title), true);
                    XPathNodeIterator iterator = xpathDocument.CreateNavigator ().Select (Pelvera.DocKIT.UX.View.ata.к (), SPOnlineClaimsContext.DefaultNamespaces);
                    string serverRelativeUrl = "";
                    while (iterator.MoveNext ()) {
                        serverRelativeUrl = iterator.Current.SelectSingleNode (Pelvera.DocKIT.UX.View.ata.Ґ (), SPOnlineClaimsContext.DefaultNamespaces).Value;
                        listInformation.ServerRelativeUrl = serverRelativeUrl;
                    }
                } catch (Exception ex) {
                    LogService.ActiveLogWriter.WriteError (Guid.Empty, Pelvera.DocKIT.UX.View.ata.hki (), Pelvera.DocKIT.UX.View.ata.hmz (), new string[]
                    {
                        ex.Message
                    });
                }
                return listInformation;
            }

            protected override async Task InterpretAsync ()
            {
                Guid id = Guid.Empty;
                string text = string.Empty;
                // Only the outer brackets and braces are trimmed before splitting on commas. For
                // {"a":"1","b":"2"} this gives the elements "a":"1" and "b":"2".
                string[] values = base.RawValue.Trim (new char[]
				{
					'[',
					'{',
					'}',
					']'
				}).Split (new char[]
				{
					','
				}).ToArray<string> ();
				SPListCache sourceTargetList = null;
				List<string> list = new List<string> ();
				string[] array = values;
				for (int i = 0; i < array.Length; i++) {
					string text2 = array [i];
					List<string> list2 = text2.Split (new char[]
					{
						':'
					}).ToList<string> ();
					// Only an element equal to the last one, whose value parses as a GUID once its
					// quotes are removed, is remapped. Every other pair passes through unchanged.
					if (list2.Count > 1 && list2 [1] != null && text2 == values.Last<string> () && Guid.TryParse (list2 [1].Trim (new char[]
					{
						'"'
					}), out id)) {
						CMPackageCloudStorageClient client = base.Interpreter.cloudStorage;
						try {
							// Stage one uses the mapped cache. A hit with a null entry leaves the
							// pair unchanged.
							if (client._mappedSourceTargetListsCache.TryGetValue (id, out sourceTargetList)) {
								if (sourceTargetList != null) {
									list2 [1] = sourceTargetList.ID.ToString ().DoubleQuoted ();
									List<string> list3 = values [1].Split (new char[]
									{
										':'
									}).ToList<string> ();
									list3 [1] = sourceTargetList.ParentWeb.ID.ToString ().DoubleQuoted ();
									// Removes the second pair already emitted and appends a copy
									// carrying the parent web ID. The output then ends with the
									// web pair followed by the remapped list pair.
									list.RemoveAt (1);
									list.Add (string.Format ("{{{0}:{1}}}", list3 [0], list3 [1]));
								}
							}
							else {
								// Stage two runs on a cache miss. It fetches the source list by ID
								// so that its title can be matched.
								Pelvera.DocKIT.Utilities.ISPListInfo sourceList = await client.SourceContext.Web.GetListAsync (id.ToString ());
								if (!string.IsNullOrEmpty (sourceList.Title)) {
									SPListCache cachedList;
									// Titles are compared trimmed and case-insensitively, and the
									// first cached list that matches is used.
									if ((cachedList = client._allListsCache.Values.Where ((SPListCache c) => string.Equals (c.Title.Trim (), sourceList.Title.Trim (), StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault ()) != null) {
										list2 [1] = cachedList.ID.ToString ().DoubleQuoted ();
										List<string> list3 = values [1].Split (new char[]
										{
											':'
										}).ToList<string> ();
										list3 [1] = cachedList.ParentWeb.ID.ToString ().DoubleQuoted ();
										list.RemoveAt (1);
										list.Add (string.Format ("{{{0}:{1}}}", list3 [0], list3 [1]));
									}
									else {
										SPListInformation listInformation;
										// The target site is queried by title. The call returns an
										// object even when the query fails or finds no list, so the
										// entry is rewritten only when a list ID came back.
										if (!string.IsNullOrEmpty ((listInformation = await this.GetTargetListInformationAsync (base.Interpreter.listCache.ParentWeb.Url, sourceList.Title)).ListId)) {
											list2 [1] = listInformation.ListId.DoubleQuoted ();
											List<string> list3 = values [1].Split (new char[]
											{
												':'
											}).ToList<string> ();
											list3 [1] = base.Interpreter.listCache.ParentWeb.ID.ToString ().DoubleQuoted ();
											list.RemoveAt (1);
											list.Add (string.Format ("{{{0}:{1}}}", list3 [0], list3 [1]));
										}
									}
								}
							}
						} catch (Exception ex) {
							LogService.ActiveLogWriter.WriteError (Guid.Empty, Pelvera.DocKIT.UX.View.ata.jbd (), Pelvera.DocKIT.UX.View.ata.jav (), new string[]
							{
								text,
								ex.Message
							});
						}
					}
					// Each element is emitted as {key:value} using only the text around its first
					// colon, so anything after a second colon is dropped.
					list.Add (string.Format ("{{{0}:{1}}}", list2 [0], list2 [1]));
				}
				List<string>.Enumerator enumerator = list.GetEnumerator ();
				try {
					while (enumerator.MoveNext ()) {
						string text3 = enumerator.Current;
						text = text + text3 + ",";
					}
				} finally {
					enumerator.Dispose ();
				}
				// The pairs are joined with commas and wrapped in one more pair of braces, for
				// example {{"a":"1"},{"b":"2"}}. The same string goes to both the property and the
				// field.
				text = text.TrimEnd (new char[]
				{
					','
				});
				base.Result.Properties [0].Value = "{" + text + "}";
				base.Result.Fields [0].Value = "{" + text + "}";
			}
		}
		private partial class SingleLookupFieldInterpreter : LookupFieldInterpreterBase
		{
			public SingleLookupFieldInterpreter (SPFieldCache field, SPMetadataInterpreter interpreter) : base (field, interpreter)
			{
				// The property will hold a lookup item ID, so its type is set to Integer here,
				// before any value is interpreted.
				base.Result.Properties [0].Type = SPDictionaryEntryValueType.Integer;
			}
			protected override async Task InterpretAsync ()
			{
				string lookupValue = null;
				// An enclosed value must contain exactly one item. A plain value is rejected only
				// when a ';' appears after its first character, because a ';' at position 0 passes
				// the check.
				if (base.IsEnclosed (base.RawValue)) {
					string[] values = base.SplitEnclosedValues (base.RawValue);
					if (values.Length == 1) {
						lookupValue = values [0];
						await this.ApplyLookupValueAsync (lookupValue).ConfigureAwait (false);
					} else {
						base.Result.ErrorCode = SPMetadataErrorCode.NotSupported;
						base.Result.Status = SPMetadataStatus.Invalid;
						base.Result.Message = string.Format ("Field '{0}' doesn't support multiple lookup items in source site.", base.Field.DisplayName);
					}
				} else {
					if (base.RawValue.IndexOf (';') > 0) {
						base.Result.ErrorCode = SPMetadataErrorCode.NotSupported;
						base.Result.Status = SPMetadataStatus.Invalid;
						base.Result.Message = string.Format ("Field '{0}' doesn't support multiple lookup items in target site.", base.Field.DisplayName);
					} else {
						await this.ApplyLookupValueAsync (base.RawValue).ConfigureAwait (false);
					}
				}
			}
			private async Task ApplyLookupValueAsync (string value)
			{
				// An ID of -1 means no item was found. The lookup is retried once with the value
				// trimmed, so " Smith " is tried as is and then as "Smith". Only a second -1 marks
				// the result NotFound.
				int text = await this.GetItemIDAsync (value).ConfigureAwait (false);
				if (text == -1) {
					text = await this.GetItemIDAsync (value.Trim ()).ConfigureAwait (false);
					if (text == -1) {
						base.Result.ErrorCode = SPMetadataErrorCode.NotFound;
						base.Result.Status = SPMetadataStatus.Invalid;
						base.Result.Message = this.FormatMessage (Pelvera.DocKIT.UX.View.ata.jay (), new[]
						{
							value
						});
						return;
					}
				}
				base.Result.Properties [0].Value = text.ToString ();
				// The field value combines the item ID with the field's LookupList converted to a
				// Guid. The Guid constructor throws if LookupList is not in GUID form.
				base.Result.Fields [0].Value = string.Format (Pelvera.DocKIT.UX.View.ata.jaz (), text, new Guid (base.Field.LookupList).ToString (Pelvera.DocKIT.UX.View.ata.ў ()));
				base.Result.ErrorCode = SPMetadataErrorCode.NoError;
				base.Result.Status = SPMetadataStatus.Valid;
				// Binding happens after the result is already marked Valid, so a failure here
				// propagates to the caller without resetting that status.
				await base.Interpreter.BindLookupItemAsync (base.Field, text).ConfigureAwait (false);
			}
		}
    }
}
