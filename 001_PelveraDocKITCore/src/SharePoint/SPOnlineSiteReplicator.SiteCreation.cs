/*
 * Activates on a target site the features that are active on a source web but missing from the
 * target. It first reads the target's feature ids into _targetFeatureIds and mounts an
 * SPFeatureReader for the source's version family. Then web.GetActivatedSiteFeaturesAsync calls
 * back once per source feature. Each callback deploys the feature's dependencies, posts an
 * activation request, writes an audit entry and reports its own progress, while one site-level
 * report tracks the whole run. _targetFeatureIds is shared by every callback and grows as
 * activations succeed, so it both seeds the skip checks and prevents repeats.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Security;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
	public partial class SPOnlineSiteReplicator
	{
		#region Methods

		/// <summary>
		/// Returns true once the enumeration of source features finishes, even when single features
		/// fault or the run is cancelled. It stays false only when an exception reaches the outer
		/// catch, such as a failure while reading the target's features or mounting the reader.
		/// </summary>
		public async Task<bool> CreateSiteAsync(SPWebInfo web, string targetPath)
		{
			bool result = false;

			// This site-level report gets a fresh UniqueID, unlike the per-feature reports below,
			// and the outer finally sends it whatever the outcome.
			CMPackageCloudUploadProgressReport progressReport = new CMPackageCloudUploadProgressReport
			{
				ActivityDate = DateTime.Now,
				ProjectName = _storageClient.Project.Name,
				UniqueID = Guid.NewGuid(),
				WebID = new Guid(_newWebEntityValue),
				BlobName = string.Format(Pelvera.DocKIT.UX.View.ata.hna(), web.Title, Pelvera.DocKIT.UX.View.ata.lim()),
				Path = web.Url,
				SourceIndex = 1,
				ObjectType = FileSystemObjectType.Feature,
				TargetPath = targetPath,
				EntityState = JobEntityState.Replicate,
				PercentageCompleted = 0,
				UploadState = CMPackageCloudUploadState.Preparing
			};

			try
			{
				// The target's existing features are read first so _targetFeatureIds holds them before any
				// activation. The callback's skip checks depend on that set being filled.
				XPathDocument document = await SPOnlineClaimsContext.CurrentContext.GetDocumentAsync(string.Format(Pelvera.DocKIT.UX.View.ata.ilr(), targetPath), true).ConfigureAwait(false);

				XPathNavigator navigator = document.CreateNavigator();

				// Each selected node contributes one id, read by the inner query relative to that
				// node.
				XPathNodeIterator nodeIterator = navigator.Select(Pelvera.DocKIT.UX.View.ata.к(), SPOnlineClaimsContext.DefaultNamespaces);

				while (nodeIterator.MoveNext())
				{
					XPathNavigator current = nodeIterator.Current;

					string title = current.SelectSingleNode(Pelvera.DocKIT.UX.View.ata.ils(), SPOnlineClaimsContext.DefaultNamespaces).Value;

					_targetFeatureIds.Add(title);
				}

				// Progress moves from 0 to 25 once the target's feature list is known; the rest of
				// the span jumps to 100 only after every callback has run.
				progressReport.PercentageCompleted = 25;

				progressReport.UploadState = CMPackageCloudUploadState.InProgress;

				progressReport.Status = Pelvera.DocKIT.UX.View.ata.lip();

				_storageClient.ProgressReporter.Report(progressReport);

				var featureReader = new SPFeatureReader(web.Context.VersionFamily);

				await featureReader.MountAsync().ConfigureAwait(false);

				// The total is the count of features already on the target, taken before any
				// activation; later additions to _targetFeatureIds do not change it.
				Interlocked.Exchange(ref _storageClient._statisticsReport._totalFeatures, (long)_targetFeatureIds.Count);

				_storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);

				await web.GetActivatedSiteFeaturesAsync(async featureId =>
				{
					// While the storage client cannot proceed, the site report is marked Cancelled
					// at 0 percent and the callback returns. That state later stops the outer code
					// from overwriting it with Completed.
					if (!_storageClient.CanProceed)
					{
						progressReport.PercentageCompleted = 0;

						progressReport.UploadState = CMPackageCloudUploadState.Cancelled;

						return;
					}

					// A feature is skipped silently, with no report and no counter change, when
					// its id is blank, already on the target (compared case-insensitively) or not
					// allowed by the storage client.
					if (string.IsNullOrWhiteSpace(featureId) || _targetFeatureIds.Contains(featureId, StringComparer.InvariantCultureIgnoreCase) || !_storageClient.CanAllowSiteORWebFeature(featureId)) return;

					// This is counted only after the skip checks, so _entities counts attempted
					// features, not all source features.
					Interlocked.Increment(ref _storageClient._statisticsReport._entities);

					// UniqueID repeats the new web's id, so every per-feature report shares the
					// same UniqueID.
					var replicateProgressReport = new CMPackageCloudUploadProgressReport
					{
						ActivityDate = DateTime.Now,
						ProjectName = _storageClient.Project.Name,
						UniqueID = new Guid(_newWebEntityValue),
						WebID = new Guid(_newWebEntityValue),
						BlobName = string.Format(Pelvera.DocKIT.UX.View.ata.hna(), featureReader.TryGeFeatureDisplayname(featureId), Pelvera.DocKIT.UX.View.ata.jcb()),
						Path = web.Url,
						SourceIndex = 1,
						ObjectType = FileSystemObjectType.Feature,
						TargetPath = targetPath,
						EntityState = JobEntityState.Replicate,
						PercentageCompleted = 0,
						UploadState = CMPackageCloudUploadState.Preparing
					};

					try
					{

						// The id is trimmed and checked again because the earlier check used the
						// untrimmed value. An id such as " abc " misses the first check but
						// matches "abc" here, and its report then ends as Ignored.
						featureId = featureId.Trim();

						if (_targetFeatureIds.Contains(featureId, StringComparer.InvariantCultureIgnoreCase))
						{
							replicateProgressReport.UploadState = CMPackageCloudUploadState.Ignored;

							return;
						}

						// Dependencies are deployed before the activation request, which targets
						// dependentFeature.Id. Any name returned in failedDependentFeatures makes
						// this feature a failure even if the request succeeds.
						FeatureInfo dependentFeature = featureReader.TryGetDependentFeatures(featureId);

						List<string> failedDependentFeatures = await DeployDependentFeaturesAsync(dependentFeature, targetPath, featureReader).ConfigureAwait(false);

						using (HttpResponseMessage response = await RestApiHelper.CreateContentRequestAsync(string.Empty, string.Format(Pelvera.DocKIT.UX.View.ata.jcc(), targetPath, dependentFeature.Id)).ConfigureAwait(false))
						{
							// Both conditions must hold for success. A successful response with a
							// failed dependency still takes the failure branch, whose audit
							// remarks then list those dependencies instead of the server message.
							if (response.IsSuccessStatusCode && failedDependentFeatures.Count() == 0)
							{
								await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
								{
									WebId = new Guid(_newWebEntityValue),
									ListId = Guid.Empty,
									SourceUrl = web.Url,
									TargetUrl = targetPath,
									Action = Pelvera.DocKIT.UX.View.ata.jcl(),
									Object = dependentFeature.DisplayName,
									Status = response.IsSuccessStatusCode ? Pelvera.DocKIT.UX.View.ata.hmp() : Pelvera.DocKIT.UX.View.ata.jbx(),
									Remarks = response.IsSuccessStatusCode ? Pelvera.DocKIT.UX.View.ata.jcn() : Pelvera.DocKIT.UX.View.ata.jcm(),
									Category = Pelvera.DocKIT.UX.View.ata.hnw()
								}).ConfigureAwait(false);

								if (response.IsSuccessStatusCode)
								{
									// Added to _targetFeatureIds so later callbacks naming the same feature
									// are skipped.
									_storageClient.TargetContext.CacheFormDigestIfAvailable(response);

									_targetFeatureIds.Add(dependentFeature.Id);

									Interlocked.Increment(ref _storageClient._statisticsReport._totalCompletedFeatures);

									_storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
								}

								replicateProgressReport.PercentageCompleted = 100;

								replicateProgressReport.UploadState = CMPackageCloudUploadState.Completed;
							}
							else
							{
								string message = string.Empty;

								// Only a 500 response is asked for a server message; other
								// failures, or an empty message, fall back to a fixed text.
								if (response.StatusCode == HttpStatusCode.InternalServerError)
								{
									message = await _storageClient.TargetContext.GetMessage(response).ConfigureAwait(false);
								}

								if (string.IsNullOrWhiteSpace(message)) message = Pelvera.DocKIT.UX.View.ata.jch();

								await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
								{
									WebId = new Guid(_newWebEntityValue),
									ListId = Guid.Empty,
									SourceUrl = web.Url,
									TargetUrl = targetPath,
									Action = Pelvera.DocKIT.UX.View.ata.jcl(),
									Object = dependentFeature.DisplayName,
									Status = Pelvera.DocKIT.UX.View.ata.ύ(),
									Remarks = failedDependentFeatures.Count() == 0 ? message : string.Format(Pelvera.DocKIT.UX.View.ata.hna(), Pelvera.DocKIT.UX.View.ata.jco(), string.Join(Pelvera.DocKIT.UX.View.ata.ibv(), failedDependentFeatures.ToArray())),
									Category = Pelvera.DocKIT.UX.View.ata.hnw()
								}).ConfigureAwait(false);

								LogService.ActiveLogWriter.WriteWarning(Guid.Empty, Pelvera.DocKIT.UX.View.ata.jbl(), Pelvera.DocKIT.UX.View.ata.jcp(), response.ReasonPhrase, dependentFeature.DisplayName, string.Format(Pelvera.DocKIT.UX.View.ata.jcq(), featureId), message);

								replicateProgressReport.UploadState = CMPackageCloudUploadState.Faulted;
							}
						}
					}
					catch (Exception ex)
					{
						// An exception from dependency deployment, the request or auditing marks
						// only this feature Faulted. It is logged and not rethrown, so the next
						// callback still runs.
						LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.ata.jbl(), Pelvera.DocKIT.UX.View.ata.jcp(), ex.Message);

						replicateProgressReport.UploadState = CMPackageCloudUploadState.Faulted;
					}
					finally
					{
						// This runs for every feature that passed the skip checks, including
						// Ignored and Faulted ones, so each attempted feature sends one progress
						// update.
						_storageClient.ProgressReporter.Report(replicateProgressReport);
						_storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
					}
				}, _storageClient.Token).ConfigureAwait(false);

				result = true;

				// A cancelled run keeps Cancelled at 0 percent. Otherwise the site report ends at
				// 100 percent even when single features faulted.
				if (progressReport.UploadState != CMPackageCloudUploadState.Cancelled)
				{
					progressReport.PercentageCompleted = 100;

					progressReport.UploadState = CMPackageCloudUploadState.Completed;

					progressReport.Status = Pelvera.DocKIT.UX.View.ata.liq();
				}
			}
			catch (Exception ex)
			{
				// The error is only logged. The result stays false, and the finally still sends
				// the site report with whatever state it had reached.
				LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.ata.jbl(), Pelvera.DocKIT.UX.View.ata.jcp(), ex.Message);
			}
			finally
			{
				_storageClient.ProgressReporter.Report(progressReport);
			}

			return result;
		}

		#endregion
	}
}
