/*
 * Adds rating or like support to an existing list on a target SharePoint site through the client
 * object model. When the source list info has ratings enabled and a voting experience other than
 * None, CreateList looks up a fixed set of site fields by ID and copies their schema XML into the
 * target list. It then records the chosen experience in a root-folder property and adds the
 * matching columns and a script link to the default view and to the view titled "Files". All work
 * is queued on one ClientContext and sent in several ExecuteQuery round trips, so every property
 * has to be loaded by an earlier round trip before it is read. Any exception stops the work where
 * it happens and is logged, and the method still returns true.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using Microsoft.SharePoint.Client;

using System.Web.UI.WebControls;
using Field = Microsoft.SharePoint.Client.Field;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>
    /// SPOnlineListReplicator
    /// </summary>
    public partial class SPOnlineListReplicator
    {
        /// <summary>
        /// CreateList
        /// </summary>
        public async Task<bool> CreateList(Pelvera.DocKIT.Utilities.ISPListInfo list, string TargetSiteUrl, string targetListName, int templateType)
        {
            // Any exception below is caught at the end of the method. This includes a
            // FormatException from a targetListName that is not a GUID, or a failing ExecuteQuery.
            // Work already committed by an earlier ExecuteQuery stays on the server.
            try
            {
                // Nothing happens, and no context is opened, unless ratings are enabled and an
                // experience other than None is chosen. The method then falls through to the delay
                // and returns true.
                if (list.IsRatingEnabled && list.VotingExperienceType != Pelvera.DocKIT.Utilities.VotingExperience.None)
                {
                    // The context is disposed when this block ends, including when an exception
                    // leaves it early.
                    using (var context = _storageClient.TargetContext.CreateClientContext(TargetSiteUrl))
                    {

                        var web = context.Web;
                        // targetListName is parsed as the list's ID rather than used as a title,
                        // so it must hold a GUID string.
                        var existinglist = web.Lists.GetById(new Guid(targetListName));

                        context.Load(existinglist);

                        // This first round trip fails, and goes to the catch, if no list with that
                        // ID exists on the target site.
                        context.ExecuteQuery();

                        // The root folder's property bag is loaded in its own round trip so that
                        // the voting option can be written into it further down.
                        context.Load(existinglist.RootFolder, folder => folder.Properties);

                        context.ExecuteQuery();

                        // These calls only build references. None of the field properties can be
                        // read until they are loaded and the ExecuteQuery below has run.
                        var likesCountFieldOne = web.AvailableFields.GetById(new Guid(@"{61E204E1-FE49-4432-9581-661526A68790}"));
                        var averageRatingFieldOne = web.AvailableFields.GetById(new Guid(@"{c38f99e4-8071-4bd6-ba60-3d7ac21f8b2f}"));
                        var ratingCountFieldOne = web.AvailableFields.GetById(new Guid(@"{534de67c-b2a8-4277-acb7-0870f5adf221}"));
                        var ratedByFieldOne = web.AvailableFields.GetById(new Guid(@"{e4ea840a-eb10-4e57-8480-9b8dd2d70025}"));
                        var ratedFieldOne = web.AvailableFields.GetById(new Guid(@"{d2cb0f49-4eb1-4a8d-b046-b096255d67ec}"));
                        var unlikesCountFieldOne = web.AvailableFields.GetById(new Guid(@"{F98F612F-7E0C-4e25-9A1A-5FB4552549BA}"));
                        var essentialFieldOne = web.AvailableFields.GetById(new Guid(@"{f8b61e83-8d55-47ce-8085-fac673b13467}"));
                        var essentialFieldTwo = web.AvailableFields.GetById(new Guid(@"{2B879063-9A2F-4831-B56C-8CA946D72345}"));
                        var essentialFieldThree = web.AvailableFields.GetById(new Guid(@"{E5AC0310-BD49-4302-B70C-25A94659EF29}"));
                        var essentialFieldFour = web.AvailableFields.GetById(new Guid(@"{2BD9212B-199F-4A4C-B4BD-0249ECA3A84A}"));

                        // The four extra fields are loaded only for template type 108. They are
                        // read only inside branches gated by the same check, so for any other
                        // template their unloaded schema is never touched.
                        if (templateType == 108)
                        {
                            context.Load(essentialFieldOne, w => w.SchemaXmlWithResourceTokens, w => w.Id, w => w.InternalName, w => w.StaticName);
                            context.Load(essentialFieldTwo, w => w.SchemaXmlWithResourceTokens, w => w.Id, w => w.InternalName, w => w.StaticName);
                            context.Load(essentialFieldThree, w => w.SchemaXmlWithResourceTokens, w => w.Id, w => w.InternalName, w => w.StaticName);
                            context.Load(essentialFieldFour, w => w.SchemaXmlWithResourceTokens, w => w.Id, w => w.InternalName, w => w.StaticName);
                        }

                        // Only the schema XML and identity properties are requested.
                        // SchemaXmlWithResourceTokens is the one value later passed to
                        // AddFieldAsXml.
                        context.Load(likesCountFieldOne, w => w.SchemaXmlWithResourceTokens, w => w.Id, w => w.InternalName, w => w.StaticName);
                        context.Load(unlikesCountFieldOne, w => w.SchemaXmlWithResourceTokens, w => w.Id, w => w.InternalName, w => w.StaticName);
                        context.Load(ratedByFieldOne, w => w.SchemaXmlWithResourceTokens, w => w.Id, w => w.InternalName, w => w.StaticName);
                        context.Load(ratedFieldOne, w => w.SchemaXmlWithResourceTokens, w => w.Id, w => w.InternalName, w => w.StaticName);
                        context.Load(ratingCountFieldOne, w => w.SchemaXmlWithResourceTokens, w => w.Id, w => w.InternalName, w => w.StaticName);
                        context.Load(averageRatingFieldOne, w => w.SchemaXmlWithResourceTokens, w => w.Id, w => w.InternalName, w => w.StaticName);

                        // One round trip fills in every field requested above.
                        context.ExecuteQuery();

                        if (list.VotingExperienceType == Pelvera.DocKIT.Utilities.VotingExperience.Ratings)
                        {
                            if (templateType == 108)
                            {
                                // AddFieldInternalNameHint keeps the internal name given in the
                                // schema XML, and the boolean decides whether the field joins the
                                // default view. For template 108, the four extra fields go to the
                                // default content type and the rating fields go to all content
                                // types.
                                existinglist.Fields.AddFieldAsXml(essentialFieldOne.SchemaXmlWithResourceTokens, true, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                                existinglist.Fields.AddFieldAsXml(essentialFieldTwo.SchemaXmlWithResourceTokens, true, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                                existinglist.Fields.AddFieldAsXml(essentialFieldThree.SchemaXmlWithResourceTokens, true, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                                existinglist.Fields.AddFieldAsXml(essentialFieldFour.SchemaXmlWithResourceTokens, true, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                                // In the Ratings branch, ratedByFieldOne is the only rating field
                                // placed in the default view. The other five are added with false.
                                existinglist.Fields.AddFieldAsXml(ratedByFieldOne.SchemaXmlWithResourceTokens, true, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToAllContentTypes);
                                existinglist.Fields.AddFieldAsXml(ratedFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToAllContentTypes);
                                existinglist.Fields.AddFieldAsXml(ratingCountFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToAllContentTypes);
                                existinglist.Fields.AddFieldAsXml(averageRatingFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToAllContentTypes);
                                existinglist.Fields.AddFieldAsXml(likesCountFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToAllContentTypes);
                                existinglist.Fields.AddFieldAsXml(unlikesCountFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToAllContentTypes);
                            }
                            else
                            {
                                // For templates other than 108, all six fields go only to the
                                // default content type. Only ratedByFieldOne is placed in the
                                // default view.
                                existinglist.Fields.AddFieldAsXml(ratedByFieldOne.SchemaXmlWithResourceTokens, true, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                                existinglist.Fields.AddFieldAsXml(ratedFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                                existinglist.Fields.AddFieldAsXml(ratingCountFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                                existinglist.Fields.AddFieldAsXml(averageRatingFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                                existinglist.Fields.AddFieldAsXml(likesCountFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                                existinglist.Fields.AddFieldAsXml(unlikesCountFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                            }
                            // The same value is written through both FieldValues and the indexer:
                            // "1" for Ratings, while the Likes branch writes "2". This write
                            // relies on the property bag loaded earlier.
                            existinglist.RootFolder.Properties.FieldValues["vti_voteexperienceoptions"] = "1";
                            existinglist.RootFolder.Properties["vti_voteexperienceoptions"] = "1";

                        }
                        else if (list.VotingExperienceType == Pelvera.DocKIT.Utilities.VotingExperience.Likes)
                        {
                            // This branch mirrors the Ratings branch, except that
                            // likesCountFieldOne is the field added to the default view instead of
                            // ratedByFieldOne.
                            if (templateType == 108)
                            {
                                existinglist.Fields.AddFieldAsXml(essentialFieldOne.SchemaXmlWithResourceTokens, true, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                                existinglist.Fields.AddFieldAsXml(essentialFieldTwo.SchemaXmlWithResourceTokens, true, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                                existinglist.Fields.AddFieldAsXml(essentialFieldThree.SchemaXmlWithResourceTokens, true, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                                existinglist.Fields.AddFieldAsXml(essentialFieldFour.SchemaXmlWithResourceTokens, true, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                                existinglist.Fields.AddFieldAsXml(likesCountFieldOne.SchemaXmlWithResourceTokens, true, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToAllContentTypes);
                                existinglist.Fields.AddFieldAsXml(unlikesCountFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToAllContentTypes);
                                existinglist.Fields.AddFieldAsXml(ratedByFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToAllContentTypes);
                                existinglist.Fields.AddFieldAsXml(ratedFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToAllContentTypes);
                                existinglist.Fields.AddFieldAsXml(ratingCountFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToAllContentTypes);
                                existinglist.Fields.AddFieldAsXml(averageRatingFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToAllContentTypes);
                            }
                            else
                            {
                                existinglist.Fields.AddFieldAsXml(likesCountFieldOne.SchemaXmlWithResourceTokens, true, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                                existinglist.Fields.AddFieldAsXml(unlikesCountFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                                existinglist.Fields.AddFieldAsXml(ratedByFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                                existinglist.Fields.AddFieldAsXml(ratedFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                                existinglist.Fields.AddFieldAsXml(ratingCountFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                                existinglist.Fields.AddFieldAsXml(averageRatingFieldOne.SchemaXmlWithResourceTokens, false, AddFieldOptions.AddFieldInternalNameHint | AddFieldOptions.AddToDefaultContentType);
                            }
                            // The Likes experience is stored as "2" through both the dictionary
                            // and the indexer, just as Ratings stores "1".
                            existinglist.RootFolder.Properties.FieldValues["vti_voteexperienceoptions"] = "2";
                            existinglist.RootFolder.Properties["vti_voteexperienceoptions"] = "2";

                        }
                        // The field additions, the list update and the root folder update are
                        // queued here. Nothing since the field load reaches the server until the
                        // ExecuteQuery two lines down.
                        existinglist.Update();
                        existinglist.RootFolder.Update();
                        context.ExecuteQuery();

                        // The default view and its field names are loaded so that the Contains
                        // checks below compare against what the server currently holds.
                        var view = existinglist.DefaultView;
                        context.Load(view);
                        context.Load(view.ViewFields);
                        context.ExecuteQuery();
                        // Any experience other than Ratings takes the else branch. Its column set
                        // has no AvgRatingOne, RatingCountOne or isRatedOne, and adds Yourvotes
                        // instead. For example, if a Likes view already shows LikesCountOne, the
                        // other five names are appended in the order written.
                        if (list.VotingExperienceType == Pelvera.DocKIT.Utilities.VotingExperience.Ratings)
                        {
                            // Each name is added only if it is absent, so running the method again
                            // on the same list does not duplicate columns in the view.
                            if (!view.ViewFields.Contains(@"AvgRatingOne"))
                            {
                                view.ViewFields.Add(@"AvgRatingOne");
                            }
                            if (!view.ViewFields.Contains(@"RatingCountOne"))
                            {
                                view.ViewFields.Add(@"RatingCountOne");
                            }
                            if (!view.ViewFields.Contains(@"isRatedOne"))
                            {
                                view.ViewFields.Add(@"isRatedOne");
                            }
                            if (!view.ViewFields.Contains(@"LikesCountOne"))
                            {
                                view.ViewFields.Add(@"LikesCountOne");
                            }
                            if (!view.ViewFields.Contains(@"UnlikesCountOne"))
                            {
                                view.ViewFields.Add(@"UnlikesCountOne");
                            }
                            if (!view.ViewFields.Contains(@"UserIdOne"))
                            {
                                view.ViewFields.Add(@"UserIdOne");
                            }
                            if (!view.ViewFields.Contains(@"RatedByOne"))
                            {
                                view.ViewFields.Add(@"RatedByOne");
                            }
                            // "file" is appended last, so for Ratings it ends up after the seven
                            // rating columns when none of them were already present.
                            if (!view.ViewFields.Contains(@"file"))
                            {
                                view.ViewFields.Add(@"file");
                            }
                        }
                        else
                        {
                            // Six names in total are checked here, against eight in the Ratings
                            // branch.
                            if (!view.ViewFields.Contains(@"LikesCountOne"))
                            {
                                view.ViewFields.Add(@"LikesCountOne");
                            }
                            if (!view.ViewFields.Contains(@"Yourvotes"))
                            {
                                view.ViewFields.Add(@"Yourvotes");
                            }
                            if (!view.ViewFields.Contains(@"UnlikesCountOne"))
                            {
                                view.ViewFields.Add(@"UnlikesCountOne");
                            }
                            if (!view.ViewFields.Contains(@"UserIdOne"))
                            {
                                view.ViewFields.Add(@"UserIdOne");
                            }
                            if (!view.ViewFields.Contains(@"RatedByOne"))
                            {
                                view.ViewFields.Add(@"RatedByOne");
                            }
                            if (!view.ViewFields.Contains(@"file"))
                            {
                                view.ViewFields.Add(@"file");
                            }
                        }

                        // The script link is set whichever branch ran. The path is server-relative
                        // and points under _layouts.
                        view.JSLink = @"/_layouts/DocKIT365/Metro/Modern_Library_Edited3.js";

                        // The new columns and the script link are queued together and committed by
                        // the next round trip.
                        view.Update();

                        // Once this succeeds, the default view keeps its changes even if the work
                        // on the "Files" view below fails.
                        context.ExecuteQuery();

                        // The view is found by its exact title. If no such view exists, the
                        // following ExecuteQuery throws, the catch logs the error, and the default
                        // view changes committed above stay in place.
                        var filesView = existinglist.Views.GetByTitle(@"Files");
                        context.Load(filesView);
                        context.Load(filesView.ViewFields);
                        context.ExecuteQuery();
                        // The same column rules and order as for the default view apply here, with
                        // Ratings getting eight names and every other experience getting six.
                        if (list.VotingExperienceType == Pelvera.DocKIT.Utilities.VotingExperience.Ratings)
                        {
                            if (!filesView.ViewFields.Contains(@"AvgRatingOne"))
                            {
                                filesView.ViewFields.Add(@"AvgRatingOne");
                            }
                            if (!filesView.ViewFields.Contains(@"RatingCountOne"))
                            {
                                filesView.ViewFields.Add(@"RatingCountOne");
                            }
                            if (!filesView.ViewFields.Contains(@"isRatedOne"))
                            {
                                filesView.ViewFields.Add(@"isRatedOne");
                            }
                            if (!filesView.ViewFields.Contains(@"LikesCountOne"))
                            {
                                filesView.ViewFields.Add(@"LikesCountOne");
                            }
                            if (!filesView.ViewFields.Contains(@"UnlikesCountOne"))
                            {
                                filesView.ViewFields.Add(@"UnlikesCountOne");
                            }
                            if (!filesView.ViewFields.Contains(@"UserIdOne"))
                            {
                                filesView.ViewFields.Add(@"UserIdOne");
                            }
                            if (!filesView.ViewFields.Contains(@"RatedByOne"))
                            {
                                filesView.ViewFields.Add(@"RatedByOne");
                            }
                            if (!filesView.ViewFields.Contains(@"file"))
                            {
                                filesView.ViewFields.Add(@"file");
                            }
                        }
                        else
                        {
                            if (!filesView.ViewFields.Contains(@"LikesCountOne"))
                            {
                                filesView.ViewFields.Add(@"LikesCountOne");
                            }
                            if (!filesView.ViewFields.Contains(@"Yourvotes"))
                            {
                                filesView.ViewFields.Add(@"Yourvotes");
                            }
                            if (!filesView.ViewFields.Contains(@"UnlikesCountOne"))
                            {
                                filesView.ViewFields.Add(@"UnlikesCountOne");
                            }
                            if (!filesView.ViewFields.Contains(@"UserIdOne"))
                            {
                                filesView.ViewFields.Add(@"UserIdOne");
                            }
                            if (!filesView.ViewFields.Contains(@"RatedByOne"))
                            {
                                filesView.ViewFields.Add(@"RatedByOne");
                            }
                            if (!filesView.ViewFields.Contains(@"file"))
                            {
                                filesView.ViewFields.Add(@"file");
                            }
                        }
                        // The "Files" view gets the same script path as the default view.
                        filesView.JSLink = @"/_layouts/DocKIT365/Metro/Modern_Library_Edited3.js";

                        filesView.Update();

                        // Last round trip. After it, the fields, the root-folder property and both
                        // views are all committed.
                        context.ExecuteQuery();

                    }
                }
            }
            catch (Exception ex)
            {
                // Only the exception message is logged, without a stack trace, and the exception
                // is not rethrown. Control continues to the delay and the return.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.C_O_365_APPLICATION_NAME, SharePointResource.TargetListCreationFailed, ex.Message);
            }
            // This is the only await in the method. Everything above, including each blocking
            // ExecuteQuery, runs on the caller's thread before the returned task is handed back.
            await Task.Delay(1);

            // Returns true on every path: when skipped, when completed, and when an exception was
            // caught and logged.
            return true;
        }
    }
}
