/*
 * Resolves display names for SharePoint features from per-version cached dictionaries keyed by
 * feature GUID, and enumerates the features activated on a web through the SOAP Webs service.
 * GetSiteFeatureAsync points a Webs service at the web's URL and awaits FeatureSoapHandler, which
 * turns the service's event-based completion into a Task. It then splits the returned
 * comma-separated text and hands each id of the requested FeatureType to the caller's traversor,
 * one at a time. GetFeatureDisplayName picks the dictionaries that match the context's version,
 * falls back from the web dictionary to the site-collection one, and finally falls back to the
 * GUID text.
 */
using Core.SharePoint;
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Threading;
using System.Threading.Tasks;
using Pelvera.DocKIT.Utilities.ListManagement;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Utilities.WebManagement;
using static Pelvera.Dockit.Planner.Core.SharePoint.SPConstants;
using ISoapWebRequestConfigurator = Pelvera.DocKIT.Utilities.SoapServiceHandlers.ISoapWebRequestConfigurator;
using SPClaimsContext = Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public partial class SPFeatureCache
    {
        #region Public
        /// <summary>
        /// IsSite limits the lookup to the site-collection dictionary, while false tries the web
        /// dictionary first and then the site-collection one. The result is never null, because a
        /// miss, a caught exception or an unlisted version all yield the GUID text.
        /// </summary>
        public String GetFeatureDisplayName(SPClaimsContext context, String featureId, Boolean IsSite)
        {
            Guid key = new Guid();
            // The parse runs before the try, so a null or non-GUID featureId throws to the caller
            // instead of being logged; key.ToString() later returns the lowercase, hyphenated form
            // of the GUID.
            key = new Guid(featureId);
            String name = "";

            try
            {
                switch (context.Version)
                {
                    case Pelvera.DocKIT.Utilities.SPVersionFamily.SharePoint2016:
                        if (IsSite) SiteFeatureCollection2016.TryGetValue(key, out name);
                        else
                        {
                            WebFeatureCollection2016.TryGetValue(key, out name);
                            // TryGetValue sets name to null on a miss, and this check relies on
                            // that to fall through to the site-collection dictionary.
                            if (name == null) SiteFeatureCollection2016.TryGetValue(key, out name);
                        }
                        break;

                    case Pelvera.DocKIT.Utilities.SPVersionFamily.SharePoint2013:
                        if (IsSite) SiteFeatureCollection2013.TryGetValue(key, out name);
                        else
                        {
                            WebFeatureCollection2013.TryGetValue(key, out name);
                            if (name == null) SiteFeatureCollection2013.TryGetValue(key, out name);
                        }
                        break;

                    case Pelvera.DocKIT.Utilities.SPVersionFamily.SharePoint2010:
                        if (IsSite) SiteFeatureCollection2010.TryGetValue(key, out name);
                        else
                        {
                            WebFeatureCollection2010.TryGetValue(key, out name);
                            if (name == null)
                                SiteFeatureCollection2010.TryGetValue(key, out name);
                        }
                        break;

                    case Pelvera.DocKIT.Utilities.SPVersionFamily.SharePoint2007:
                        if (IsSite) SiteFeatureCollection2007.TryGetValue(key, out name);
                        else
                        {
                            WebFeatureCollection2007.TryGetValue(key, out name);
                            if (name == null)
                                SiteFeatureCollection2007.TryGetValue(key, out name);
                        }
                        break;

                    // Versions outside the four cached families get no lookup at all.
                    default: name = key.ToString(); break;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.ToString(),
                               MethodBase.GetCurrentMethod().Name, ex.Message);
                name = key.ToString();
            }
            // This covers a miss when IsSite is true, or a miss in both dictionaries.
            if (name == null)
                name = key.ToString();

            return name;
        }

        private sealed class FeatureSoapHandler
        {
            private SPClaimsContext _context;

            public FeatureSoapHandler(SPClaimsContext context)
            {
                this._context = context;
            }

            /// <summary>
            /// An error faults the task, a cancellation cancels it, and otherwise the task
            /// completes with the result string. The handler is attached before the call starts, so
            /// an early completion is not missed.
            /// </summary>
            internal Task<string> GetActivateFeaturesAsync(Webs service)
            {
                var tcs = new TaskCompletionSource<string>();
                service.GetActivatedFeaturesCompleted += (s, e) =>
                {
                    // Check for the completion eventArgs here
                    if (e.Error != null)
                        tcs.TrySetException(e.Error);
                    else if (e.Cancelled)
                        tcs.TrySetCanceled();
                    else
                        tcs.TrySetResult(e.Result);
                };
                service.GetActivatedFeaturesAsync();
                return tcs.Task;
            }
        }
        
        private sealed class FeatureRestHandler
        {
            
        }

        /// <summary>
        /// Each matching id is awaited in traversor before the next one starts. Any failure,
        /// including one thrown by traversor or a canceled SOAP task, is logged and swallowed, so
        /// the caller cannot tell a partial enumeration from a complete one.
        /// </summary>
        public async Task GetSiteFeatureAsync(SPWebCache web, SPFeatureCache.FeatureType featureType, Func<String, Task> traversor, CancellationToken cancelToken)
        {
            try
            {
                // The using block disposes the service even when traversor throws.
                using (Webs service = new Webs((ISoapWebRequestConfigurator)web.Context))
                {
                    service.Url = string.Format(ControlCollection.Slide, web.Url);
                    var handler = new FeatureSoapHandler(web.Context);
                    var result = await handler.GetActivateFeaturesAsync(service);
                    List<String> features = new List<string>();

                    // For example, "a,,a" processes "a" once: the empty entry is skipped, and if
                    // "a" matched featureType the repeat is filtered out by features.
                    foreach (var featureId in result.Split(','))
                    {
                        if (!features.Contains(featureId) && !string.IsNullOrEmpty(featureId))
                        {
                            // Cancellation is checked only between ids, and it ends the loop
                            // quietly instead of throwing.
                            if (cancelToken.IsCancellationRequested)
                                break;
                            // The type depends only on whether the untrimmed id starts with
                            // ControlCollection.driven.
                            FeatureType fType = featureId.StartsWith(ControlCollection.driven) ? FeatureType.SiteFeature : FeatureType.WebFeature;

                            String sPFeature = string.IsNullOrEmpty(featureId) ? null : featureId.Trim();
                            if (featureType == fType)
                            {
                                // Only ids that match the requested type are recorded, so
                                // duplicates are suppressed among those ids alone.
                                features.Add(featureId);
                                await traversor(sPFeature);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.ToString(),
                               MethodBase.GetCurrentMethod().Name, ex.Message);
            }
        }
        #endregion Public

        /// <summary>
        /// GetSiteFeatureAsync assigns SiteFeature to ids that carry the ControlCollection.driven
        /// prefix and WebFeature to all other ids.
        /// </summary>
        public enum FeatureType
        {
            WebFeature = 0,
            SiteFeature = 1,
        }
    }

}
