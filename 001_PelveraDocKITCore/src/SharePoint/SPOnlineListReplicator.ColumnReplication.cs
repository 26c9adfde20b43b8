/*
 * Replicates one source list column onto the target list through SharePoint REST calls. It picks a
 * path by whether the column already exists on the target, whether it depends on a matching site
 * field, or by its field type kind. Several collections passed in by the caller carry state from
 * one call to the next: failedLookupFields holds IDs that later lookups must skip, bcsfields and
 * bcsSecondryfields record external-data fields with their creation result, and
 * nonLoggerDependentFields lists columns that get no failure audit. Each outcome goes to the
 * replicator audit, the column progress report and the shared statistics.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.Linq;
using Newtonsoft.Json;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
namespace Pelvera.DocKIT.Core.SharePoint
{
   public partial class SPOnlineListReplicator
    {
		/// <summary>
		/// Errors are caught at two levels. Failures before the column report exists are logged
		/// with one message. Failures during replication are logged with another, while the inner
		/// finally still publishes the column report and statistics.
		/// </summary>
		private async Task ReplicateFieldAsync(ISPFieldInfo field, ISPListInfo list, string targetPath, List<string> failedLookupFields, CMPackageCloudUploadProgressReport progressReport, Dictionary<string, string> listFieldCollection, string listPath, List<string> nonLoggerDependentFields, Dictionary<string, bool> bcsfields, Dictionary<string, bool> bcsSecondryfields)
        {
			try
			{
				// Cleared so that a failure audit at the end only shows an error message set while
				// replicating this column.
				this.operationError = string.Empty;
				// Columns the storage client does not allow, judged by display name, are skipped
				// with no statistics, audit or progress report.
				if (!this._storageClient.CanAllowLisColumn(field.DisplayName))
				{
					return;
				}
				// A lookup whose referenced column is recorded as failed (compared
				// case-insensitively) is skipped, so no lookup is created against a column that is
				// missing on the target.
				if (LookupFieldKinds.Contains(field.FieldTypeKind) && failedLookupFields.Contains(field.LookupFieldRef, StringComparer.InvariantCultureIgnoreCase))
				{
					return;
				}
				this._storageClient._statisticsReport._replicationText = string.Format(
							ata.lmx(),
							field.DisplayName
							);
				// Counters on the shared statistics report are incremented with Interlocked rather
				// than plain ++.
				Interlocked.Increment(ref this._storageClient._statisticsReport._totalColumns);
				SiteFieldNode spfieldInfo = null;
				// Reports whether the column depends on a site field and may return that field's
				// node. A true result with a null node leads to replicating the site field first,
				// further down.
				bool lookupMatchingField = this.DetectTargetListTaxonomyDependentFields(list, field, out spfieldInfo);
				Interlocked.Increment(ref this._storageClient._statisticsReport._entities);
				this._storageClient.StatisticsReporter.Report(this._storageClient._statisticsReport);
				// Starts at Preparing and 0 percent and is only moved to Completed or Ignored at
				// the end. Any other outcome, such as an existing column that was not updated or
				// an exception, is reported still as Preparing.
				CMPackageCloudUploadProgressReport columnReport = new CMPackageCloudUploadProgressReport
				{
					ActivityDate = DateTime.Now,
					ProjectName = this._storageClient.Project.Name,
					UniqueID = new Guid(this._listid),
					WebID = this.targetWeb.ID,
					BlobName = String.Format(ata.hna(), field.DisplayName, ata.lhq()),
					Path = this._contextUrl,
					SourceIndex = 1,
					ObjectType = FileSystemObjectType.Column,
					TargetPath = targetPath,
					EntityState = JobEntityState.Replicate,
					PercentageCompleted = 0,
					UploadState = CMPackageCloudUploadState.Preparing
				};
				// On cancellation the caller's list-level report is marked Cancelled and the
				// method returns before the inner try, so no column report is sent.
				if (!this._storageClient.CanProceed)
				{
					progressReport.PercentageCompleted = 0;
					progressReport.UploadState = CMPackageCloudUploadState.Cancelled;
					return;
				}
				try
				{
					bool isCreated = false;
					// Columns already on the target are only updated, never created again.
					bool fieldExists = listFieldCollection.ContainsKey(field.InternalName);
					if (fieldExists)
					{
						// Only visible, writable columns, apart from one excluded internal name,
						// are updated. For any other column nothing is sent and isCreated stays
						// false.
						if (field.ReadOnlyField == false && field.Hidden == false && field.InternalName != ata.hub())
						{
							// The key is matched case-insensitively so the target's own spelling
							// of the internal name goes into the request URL. The value is the
							// target column's current title.
							KeyValuePair<string, string> keyValuePair2 = listFieldCollection.FirstOrDefault(item => string.Equals(item.Key, field.InternalName, StringComparison.OrdinalIgnoreCase));
							// The interpreter builds the merge payload for the field's type kind,
							// and its Result is serialized as the request body.
							SPOnlineListReplicator.fieldTypeKindInterpreter literal = SPOnlineListReplicator.fieldTypeKindInterpreter.GetLiteral(field);
							await literal.InterpretAsync(field.FieldTypeKind);
							HttpResponseMessage content = await RestApiHelper.MergeContentRequestAsync(
								JsonConvert.SerializeObject(
									literal.Result
								),
								string.Format(ata.lmy(), listPath, keyValuePair2.Key)
							);
							using (content)
							{
								if (content.IsSuccessStatusCode)
								{
									isCreated = true;
									// The form digest from a successful response is cached for the
									// requests that follow.
									this._storageClient.TargetContext.CacheFormDigestIfAvailable(content);
								}
							}
							// A second merge renames the column only when the target title differs
							// from the source display name. Either merge succeeding counts as
							// created.
							if (keyValuePair2.Value != field.DisplayName)
							{
								HttpResponseMessage content2 = await RestApiHelper.MergeContentRequestAsync(
									JsonConvert.SerializeObject(
										new
										{
											__metadata = new
											{
												type = ata.lmz()
											},
											Title = field.DisplayName
										}
									),
									string.Format(ata.lmy(), listPath, keyValuePair2.Key)
								);
								using (content2)
								{
									if (content2.IsSuccessStatusCode)
									{
										isCreated = true;
										this._storageClient.TargetContext.CacheFormDigestIfAvailable(content2);
									}
								}
							}
						}
					}
					else if (lookupMatchingField)
					{
						// Fields in this one group only produce a warning and are not replicated.
						if (string.Equals(field.Group, ata.lna(), StringComparison.InvariantCultureIgnoreCase))
						{
							LogService.ActiveLogWriter.WriteWarning(Guid.Empty, ata.hki(), ata.lnb(), list.Url, targetPath, field.InternalName, field.DisplayName, field.Group, ata.lnc());
						}
						else
						{
							// When no target site field was found, the site column is first
							// replicated into the parent web. A null result leaves the column
							// uncreated.
							if (spfieldInfo == null)
							{
								spfieldInfo = await this.ReplicateFieldAsync(field, list.ParentWeb, targetPath, progressReport);
								lookupMatchingField = (spfieldInfo != null);
							}
							// The site field is linked only if its name is not already a list
							// column, so no second link is added.
							if (spfieldInfo != null && !listFieldCollection.ContainsKey(spfieldInfo.Name))
							{
								isCreated = await this.ManageSiteFieldLink(targetPath, spfieldInfo);
								// These two internal names are exempted from the failure audit at
								// the end.
								if (string.Equals(field.InternalName, ata.lnd(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(field.InternalName, ata.lne(), StringComparison.InvariantCultureIgnoreCase))
								{
									nonLoggerDependentFields.Add(field.InternalName);
								}
								LogService.Trace(delegate ()
								{
									LogService.ActiveLogWriter.WriteInformation(Guid.Empty, ata.hki(), ata.lnj(), field.DisplayName, targetPath, field.InternalName);
								});
							}
						}
					}
					else if (!field.Hidden)
					{
						string fieldTypeKind = field.FieldTypeKind;
						if (fieldTypeKind == ata.ivs() || fieldTypeKind == ata.ivt())
						{
							// These two kinds need a target newer than SharePoint 2007. On older
							// targets only an error is logged and the column stays uncreated.
							if (list.Context.VersionFamily > SPVersionFamily.SharePoint2007)
							{
								// One particular field of the second kind is added from the
								// available fields instead of being replicated as a site field.
								if (field.FieldTypeKind == ata.ivt() && field.InternalName == ata.lbr())
								{
									isCreated = this.AddAvailableFieldToList(list, field, targetPath);
								}
								else
								{
									isCreated = await this.ReplicateSiteField(list, field, targetPath);
								}
							}
							else
							{
								LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.hki(), ata.lnb(), ata.lng());
							}
						}
						else if (fieldTypeKind == ata.iwc())
						{
							isCreated = this.AddAvailableFieldToList(list, field, targetPath);
						}
						else if (fieldTypeKind == ata.hum())
						{
							isCreated = await this.CreateExternalDataFieldAsync(list, field, targetPath);
							if (!string.IsNullOrEmpty(field.BcsField))
							{
								// The related field is recorded with this creation result. When
								// that hidden field is processed later, the hidden branch below
								// creates it only if the result is true.
								bcsfields.Add(field.BcsRelatedField, isCreated);
								nonLoggerDependentFields.Add(field.BcsRelatedField);
							}
							if (field.BcsSecondaryFields != null && field.BcsSecondaryFields.Count() > 0)
							{
								// Each secondary field keeps the first creation result recorded
								// for it, but every secondary field is exempted from the failure
								// audit.
								foreach (KeyValuePair<string, string> secondaryField in field.BcsSecondaryFields)
								{
									if (!bcsSecondryfields.ContainsKey(secondaryField.Value))
									{
										bcsSecondryfields.Add(secondaryField.Value, isCreated);
									}
									nonLoggerDependentFields.Add(secondaryField.Value);
								}
							}
						}
						else if (fieldTypeKind == ata.ivu() || fieldTypeKind == ata.ivv() || fieldTypeKind == ata.lnf())
						{
							// Lookup-like kinds are created unless the column they reference is in
							// the failed list.
							if (string.IsNullOrEmpty(field.LookupFieldRef) || !failedLookupFields.Contains(field.LookupFieldRef))
							{
								isCreated = await this.CreateFieldAsync(list, targetPath, field);
							}
							// A failed field with no lookup reference of its own records its ID,
							// so later lookups pointing at it are stopped by the check at the top.
							if (!isCreated && string.IsNullOrEmpty(field.LookupFieldRef))
							{
								failedLookupFields.Add(field.ID.ToString());
							}
						}
						else if (bcsSecondryfields.ContainsKey(field.InternalName))
						{
							bool isBcsSecondaryField = false;
							if (bcsSecondryfields.TryGetValue(field.InternalName, out isBcsSecondaryField) && isBcsSecondaryField)
							{
								XElement schema = null;
								// Malformed schema XML throws here. The inner catch logs it, and
								// the finally still reports the column.
								schema = XElement.Parse(field.SchemaXml);
								using (HttpResponseMessage message = await RestApiHelper.CreateContentRequestAsync(
									JsonConvert.SerializeObject(
										new
										{
											parameters = new
											{
												__metadata = new
												{
													type = ata.lhn()
												},
												Options = 8,
												SchemaXml = schema.ToString()
											}
										}
									),
									string.Format(ata.lkv(), targetPath, this._listid)
								))
								{
									this._storageClient.TargetContext.CacheFormDigestIfAvailable(message);
									if (message.IsSuccessStatusCode)
									{
										isCreated = true;
									}
									else
									{
										isCreated = false;
									}
								}
							}
						}
						else
						{
							// All remaining visible kinds are replicated from their schema XML
							// against the list path.
							isCreated = await this.ReplicateFieldUsingSchema(field, listPath);
						}
						LogService.Trace(delegate ()
						{
							LogService.ActiveLogWriter.WriteInformation(Guid.Empty, ata.hki(), ata.lnj(), field.DisplayName, targetPath, field.InternalName);
						});
					}
					else
					{
						bool flag = false;
						// A hidden external-data related field is created from its schema only if
						// its primary field succeeded. The response is not checked, so isCreated
						// stays false, and the field is exempted from the failure audit.
						if (bcsfields.TryGetValue(field.InternalName, out flag) && flag)
						{
							XElement xelement = null;
							xelement = XElement.Parse(field.SchemaXml);
							using (HttpResponseMessage message = await RestApiHelper.CreateContentRequestAsync(
								JsonConvert.SerializeObject(
									new
									{
										parameters = new
										{
											__metadata = new
											{
												type = ata.lhn()
											},
											Options = 8,
											SchemaXml = xelement.ToString()
										}
									}
								),
								string.Format(ata.lkv(), targetPath, this._listid)
							))
							{
								this._storageClient.TargetContext.CacheFormDigestIfAvailable(message);
							}
						}
						nonLoggerDependentFields.Add(field.InternalName);
					}
					// Related external-data fields get no success audit. The remark tells an
					// updated existing column from a newly created one.
					if (isCreated && !bcsfields.ContainsKey(field.InternalName))
					{
						await this._storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
						{
							WebId = this.targetWeb.ID,
							ListId = new Guid(this._listid),
							SourceUrl = this._contextUrl,
							TargetUrl = this.targetListUrl,
							Action = ata.lnh(),
							Object = field.DisplayName,
							Status = ata.hmp(),
							Remarks = (fieldExists ? ata.lnj() : ata.lni()),
							Category = ata.hmq()
						});
						Interlocked.Increment(ref this._storageClient._statisticsReport._totalCompletedColumns);
						columnReport.PercentageCompleted = 100;
						columnReport.UploadState = CMPackageCloudUploadState.Completed;
					}
					else if (!fieldExists && !nonLoggerDependentFields.Contains(field.InternalName))
					{
						await this._storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
						{
							WebId = this.targetWeb.ID,
							ListId = new Guid(this._listid),
							SourceUrl = this._contextUrl,
							TargetUrl = this.targetListUrl,
							Action = ata.lnh(),
							Object = field.DisplayName,
							Status = ata.ύ(),
							Remarks = (string.IsNullOrEmpty(this.operationError) ? ata.lnk() : this.operationError),
							Category = ata.hmq()
						});
						// fieldExists is false in this branch, so the column is reported as
						// Ignored.
						columnReport.UploadState = (fieldExists ? CMPackageCloudUploadState.Cancelled : CMPackageCloudUploadState.Ignored);
					}
				}
				catch (Exception ex)
				{
					LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.hki(), ata.lnb(), ata.lnl(), list.Url, field.DisplayName, field.InternalName, ex.Message);
				}
				finally
				{
					// Runs on both success and exception, so each column that reached the inner
					// try gets a progress report and a statistics update.
					this._storageClient.ProgressReporter.Report(columnReport);
					this._storageClient.StatisticsReporter.Report(this._storageClient._statisticsReport);
				}
			}
			catch (Exception ex)
			{
				LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.hki(), ata.lnm(), list.Url, field.DisplayName, field.InternalName, ex.Message);
			}
		}
   }
}
