/*
 * Copies a source web's site columns to a target site and skips any column the target already has.
 * ReplicateSiteColumns sets up one progress report for the whole batch and loads the target's
 * existing fields into a dictionary. It then has web.GetFieldsAsync call ReplicateSiteColumn for
 * each source field, with the target fields and the batch report passed in. Each per-field call
 * tries schema replication first, falls back to a REST post for some field types, writes an audit
 * entry and sends its own progress report. Both methods check _storageClient.CanProceed, and a
 * per-field cancellation marks the shared batch report so the batch is not reported as Completed.
 */
using Microsoft.Online.SharePoint.TenantAdministration;
using Microsoft.SharePoint.Client.Publishing;
using Microsoft.SharePoint.Client.WorkflowServices;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.UX.View;
using Microsoft.WindowsAzure.Storage.Table;
using System.Security;
using System.Net.Http;
using System.Threading;

using System.Data;
using Task = System.Threading.Tasks.Task;
using View = Pelvera.DocKIT.Core.Resources.View;

namespace Pelvera.DocKIT.Core.SharePoint
{
	public partial class SPOnlineSiteReplicator
	{
		/// <summary>
		/// The batch report moves from 0/Preparing to 25/InProgress, to 50 once the target fields
		/// are loaded, and to 100/Completed unless a per-field call cancelled it. Exceptions are
		/// logged and added to _exceptionInfo, not rethrown.
		/// </summary>
		public async Task ReplicateSiteColumns(SPWebInfo web, string targetPath)
		{
			// This one report object is handed to every ReplicateSiteColumn call, which may set it
			// to Cancelled.
			var progressReport = new CMPackageCloudUploadProgressReport
			{
				ActivityDate = DateTime.Now,
				ProjectName = _storageClient.Project.Name,
				UniqueID = Guid.NewGuid(),
				WebID = new Guid(_newWebEntityValue),
				BlobName = string.Format(View.ReplicatorCloudBlobSiteColumn, web.Title, View.AllSiteColumns),
				Path = web.Url,
				SourceIndex = 1,
				ObjectType = FileSystemObjectType.Column,
				TargetPath = targetPath,
				EntityState = JobEntityState.Replicate,
				PercentageCompleted = 0,
				UploadState = CMPackageCloudUploadState.Preparing,
			};

			try
			{
				LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, Resources.CategorySiteReplicator, Resources.MethodCallerReplicateSiteContentTypes, web.Url, targetPath));

				// Cancelling here leaves the report at 0 percent and Cancelled; the finally block
				// still sends it.
				if (!_storageClient.CanProceed)
				{
					LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, Resources.CategorySiteReplicator, Resources.MethodCallerReplicateSiteFields, web.Url, targetPath, Resources.ReplicatorCancelled));
					progressReport.PercentageCompleted = 0;
					progressReport.UploadState = CMPackageCloudUploadState.Cancelled;
					return;
				}

				progressReport.PercentageCompleted = 25;
				progressReport.UploadState = CMPackageCloudUploadState.InProgress;
				progressReport.Status = Resources.FetchingTargetColumns;
				_storageClient.ProgressReporter.Report(progressReport);

				Dictionary<String, String> fieldCollection;
				// Holds the fields already on the target. ReplicateSiteColumn looks up each source
				// field's internal name in it to decide whether to skip the field.
				fieldCollection = await GetFieldCollection(string.Format(View.ReplicatorCallerSiteFields, targetPath));

				// Reported as 50 percent before any column is processed; no step between 50 and
				// 100 is sent for this report.
				progressReport.PercentageCompleted = 50;
				_storageClient.ProgressReporter.Report(progressReport);

				// The token lets the field enumeration stop on cancellation. Shared statistics are
				// updated with Interlocked inside the callback.
				await web.GetFieldsAsync(field => ReplicateSiteColumn(web, targetPath, field, progressReport, fieldCollection), _storageClient.Token);

				// A per-field call that found CanProceed false has already set the shared report
				// to Cancelled. This check keeps that state instead of overwriting it with
				// Completed.
				if (progressReport.UploadState != CMPackageCloudUploadState.Cancelled)
				{
					progressReport.PercentageCompleted = 100;
					progressReport.UploadState = CMPackageCloudUploadState.Completed;
					progressReport.Status = Resources.Completed;
				}
			}
			catch (Exception ex)
			{
				LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.CategorySiteReplicator, Resources.MethodCallerReplicateSiteFields, ex.Message);
				// Only the message text is kept for the caller. The exception itself is swallowed.
				_exceptionInfo += Resources.ErrorReplicatingSiteFieldsMsg;
			}
			finally
			{
				// Runs on success, on the early cancel return and after an exception, so the batch
				// report is always sent in its final state.
				_storageClient.ProgressReporter.Report(progressReport);
			}
		}

		/// <summary>
		/// Handles one field with these outcomes: already on the target means Ignored, with an
		/// audit entry marked Skipped; a reference-only type goes to _siteFields with no write to
		/// the target; any other type is replicated by schema, and types outside the six schema
		/// types fall back to REST.
		/// </summary>
		private async Task ReplicateSiteColumn(SPWebInfo web, string targetPath, ISPFieldInfo field, CMPackageCloudUploadProgressReport progressReport, Dictionary<string, string> allAvailableFields)
		{
			// This cancel path sits outside the try, so no column report is sent. It changes the
			// shared batch report, not a column report.
			if (!_storageClient.CanProceed)
			{
				progressReport.PercentageCompleted = 0;
				progressReport.UploadState = CMPackageCloudUploadState.Cancelled;
				return;
			}

			// Counts every field examined, including ones later skipped or faulted. Only successes
			// increment _totalCompletedColumns.
			Interlocked.Increment(ref _storageClient._statisticsReport._entities);
			_storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);

			var columnProgressReport = new CMPackageCloudUploadProgressReport
			{
				ActivityDate = DateTime.Now,
				ProjectName = _storageClient.Project.Name,
				UniqueID = Guid.NewGuid(),
				WebID = new Guid(_newWebEntityValue),
				BlobName = string.Format(View.ReplicatorCloudBlobSiteColumn, field.DisplayName, View.SiteColumns),
				Path = web.Url,
				SourceIndex = 1,
				ObjectType = FileSystemObjectType.Column,
				TargetPath = targetPath,
				EntityState = JobEntityState.Replicate,
				PercentageCompleted = 0,
				UploadState = CMPackageCloudUploadState.Preparing,
			};

			try
			{
				// Matches on internal name, not display name, so a renamed display name does not
				// cause a duplicate.
				if (!allAvailableFields.ContainsKey(field.InternalName))
				{
					// Reference-only fields are not created on the target and get no audit entry.
					// Because this returns before the step that sets 100 percent, the column
					// report is sent as Completed at 0 percent.
					if (string.Equals(field.FieldTypeKind, View.ReferenceOnlyFieldType1, StringComparison.InvariantCultureIgnoreCase)
					   || string.Equals(field.FieldTypeKind, View.ReferenceOnlyFieldType2, StringComparison.InvariantCultureIgnoreCase))
					{
						this._siteFields.Add(field);
						columnProgressReport.UploadState = CMPackageCloudUploadState.Completed;
						LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, Resources.CategorySiteReplicator, Resources.MethodCallerReplicateSiteFields, web.Url, targetPath, field.DisplayName, Resources.ReplicatedToTargetReferenceOnly));
						return;
					}

					// For these six types a schema failure is final: the column is marked Faulted
					// with no REST fallback.
					if (string.Equals(field.FieldTypeKind, View.SchemaFieldType1, StringComparison.InvariantCultureIgnoreCase) || string.Equals(field.FieldTypeKind, View.SchemaFieldType2, StringComparison.InvariantCultureIgnoreCase)
						|| string.Equals(field.FieldTypeKind, View.SchemaFieldType3, StringComparison.InvariantCultureIgnoreCase) || string.Equals(field.FieldTypeKind, View.SchemaFieldType4, StringComparison.InvariantCultureIgnoreCase)
						|| string.Equals(field.FieldTypeKind, View.SchemaFieldType5, StringComparison.InvariantCultureIgnoreCase) || string.Equals(field.FieldTypeKind, View.SchemaFieldType6, StringComparison.InvariantCultureIgnoreCase))
					{

						var replicationResult = await ReplicateSiteFieldsUsingSchema(field, targetPath, string.Empty);

						if (replicationResult.Result)
						{
							columnProgressReport.UploadState = CMPackageCloudUploadState.Completed;
							LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, Resources.CategorySiteReplicator, Resources.MethodCallerReplicateSiteFields, web.Url, targetPath, field.DisplayName, Resources.ReplicationCompleted));
							await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
							{
								WebId = new Guid(_newWebEntityValue),
								ListId = Guid.Empty,
								SourceUrl = web.Url,
								TargetUrl = targetPath,
								Action = Resources.ReplicationAction,
								Object = field.DisplayName,
								Status = Resources.StatusCommon,
								Remarks = Resources.ReplicationCompleted,
								Category = Resources.AuditCat_Site_Fields
							});
							Interlocked.Increment(ref _storageClient._statisticsReport._totalCompletedColumns);
						}
						else
						{
							columnProgressReport.UploadState = CMPackageCloudUploadState.Faulted;
							LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.CategorySiteReplicator, Resources.MethodCallerReplicateSiteFields, web.Url, targetPath, field.DisplayName, Resources.ReplicationFailed);
							await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
							{
								WebId = new Guid(_newWebEntityValue),
								ListId = Guid.Empty,
								SourceUrl = web.Url,
								TargetUrl = targetPath,
								Action = Resources.ReplicationAction,
								Object = field.DisplayName,
								Status = Resources.FailureCaption,
								Remarks = Resources.ReplicationError,
								Category = Resources.AuditCat_Site_Fields
							});
						}
					}
					else
					{
						// Other types also try the schema first. Only when that fails does the
						// REST path below run.
						var replicationResult1 = await ReplicateSiteFieldsUsingSchema(field, targetPath, string.Empty);

						if (replicationResult1.Result)
						{
							columnProgressReport.UploadState = CMPackageCloudUploadState.Completed;
							LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, Resources.CategorySiteReplicator, Resources.MethodCallerReplicateSiteFields, web.Url, targetPath, field.DisplayName, Resources.ReplicationCompleted));
							await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
							{
								WebId = new Guid(_newWebEntityValue),
								ListId = Guid.Empty,
								SourceUrl = web.Url,
								TargetUrl = targetPath,
								Action = Resources.ReplicationAction,
								Object = field.DisplayName,
								Status = Resources.StatusCommon,
								Remarks = Resources.ReplicationCompleted,
								Category = Resources.AuditCat_Site_Fields
							});
							Interlocked.Increment(ref _storageClient._statisticsReport._totalCompletedColumns);
						}
						else
						{
							// The retry count depends on the field type kind and is passed to
							// GetStandardFieldProperties; no retry loop runs here.
							int retries = (GetOutboundWebRequestRetries(field.FieldTypeKind));
							// Null properties are left out of the JSON body, so only set values
							// are posted to the field endpoint under targetPath. The using block
							// disposes the response.
							using (var response = await RestApiHelper.CreateContentRequestAsync(JsonConvert.SerializeObject(GetStandardFieldProperties(field, retries), Formatting.None, new JsonSerializerSettings { NullValueHandling = NullValueHandling.Ignore }), string.Format(View.ReplicatorFieldSyncRESTApi, targetPath)))
							{
								if (response.IsSuccessStatusCode)
								{
									// Gives the successful response to the target context, which
									// caches a form digest if the response carries one.
									_storageClient.TargetContext.CacheFormDigestIfAvailable(response);
									columnProgressReport.UploadState = CMPackageCloudUploadState.Completed;
									await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
									{
										WebId = new Guid(_newWebEntityValue),
										ListId = Guid.Empty,
										SourceUrl = web.Url,
										TargetUrl = targetPath,
										Action = Resources.ReplicationAction,
										Object = field.DisplayName,
										Status = Resources.StatusCommon,
										Remarks = Resources.ReplicationCompleted,
										Category = Resources.AuditCat_Site_Fields
									});
									LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, Resources.CategorySiteReplicator, Resources.MethodCallerReplicateSiteFields, web.Url, targetPath, field.DisplayName, Resources.ReplicationCompleted));
									Interlocked.Increment(ref _storageClient._statisticsReport._totalCompletedColumns);
								}
								else
								{
									columnProgressReport.UploadState = CMPackageCloudUploadState.Faulted;
									// The HTTP reason phrase is logged so the cause of the
									// rejection shows in the error log.
									LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.CategorySiteReplicator, Resources.MethodCallerReplicateSiteFields, web.Url, targetPath, field.DisplayName, response.ReasonPhrase, Resources.ReplicationFailed);
									await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
									{
										WebId = new Guid(_newWebEntityValue),
										ListId = Guid.Empty,
										SourceUrl = web.Url,
										TargetUrl = targetPath,
										Action = Resources.ReplicationAction,
										Object = field.DisplayName,
										Status = Resources.FailureCaption,
										Remarks = Resources.ReplicationError,
										Category = Resources.AuditCat_Site_Fields
									});
								}
							}
						}
					}

					// Reached on every created or failed path, so Faulted columns also end at 100
					// percent. Skipped columns stay at 0.
					columnProgressReport.PercentageCompleted = 100;
				}
				else
				{
					// The target already has a field with this internal name, so nothing is
					// written. The column is audited as Skipped and marked Ignored.
					await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
					{
						WebId = new Guid(_newWebEntityValue),
						ListId = Guid.Empty,
						SourceUrl = web.Url,
						TargetUrl = targetPath,
						Action = Resources.ReplicationAction,
						Object = field.DisplayName,
						Status = Resources.Skipped,
						Remarks = Resources.TargetAlreadyContainsField,
						Category = Resources.AuditCat_Site_Fields
					});
					LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, Resources.CategorySiteReplicator, Resources.MethodCallerReplicateSiteFields, web.Url, targetPath, field.DisplayName, Resources.TheTargetAlreadyContainsTheColumn));
					columnProgressReport.UploadState = CMPackageCloudUploadState.Ignored;
				}

			}
			catch (Exception ex)
			{
				// Covers failures in any step, including audit writes. The exception is not
				// rethrown, so it never reaches ReplicateSiteColumns' catch or its _exceptionInfo.
				LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.CategorySiteReplicator, Resources.MethodCallerReplicateSiteFields, Resources.ReplicationFailedForField + field.DisplayName, ex.Message);
				columnProgressReport.UploadState = CMPackageCloudUploadState.Faulted;
			}
			finally
			{
				// Sends the column report on every path inside the try, including the
				// reference-only early return.
				_storageClient.ProgressReporter.Report(columnProgressReport);
			}
		}
	}
}
