/*
 * Loads a SharePoint site and its lists into the explorer's item collection and breadcrumb trail.
 * PrepareBreadCrumb reuses or replaces the shared claims context, adds the site as an item, and
 * mounts its web info. It then runs FetchListsAsync alongside EnumerateSites. FetchListsAsync
 * walks the web's lists and calls AddListAsync once per list, while AddWeb resets the trail and
 * appends one entry per web. Changes to the breadcrumb collections and icon creation are sent to
 * the WPF dispatcher, and each failure is logged by message without being rethrown.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Utilities;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
	public partial class SharePointExplorerListViewModel : ViewModelBase
	{
		/// <summary>
		/// The context lives in _spContextContainer, so replacing it here changes the context used
		/// by every later call that reads the container.
		/// </summary>
		private async Task PrepareBreadCrumb(string siteUrl, SharePointItemModel currentSite, bool isRoot)
		{
			try
			{
				SPClaimsContext context = this._sharePointExplorerViewModel._spContextContainer._spContext;
				SharePointItemModel siteItem = new SharePointItemModel();
				// When siteUrl is not under the current web URL, the old context is disposed and a
				// new one is built with the source profile's credentials. The last breadcrumb
				// entry then takes the new web's ID, so at least one entry must already exist.
				if (!siteUrl.StartsWith(context.Web.Url))
				{
					context.Dispose();
					global::System.Net.ICredentials networkCredential = global::Pelvera.DMS.ProfileManagerBase.GetNetworkCredential(this._parentViewModel._settings.profileManager.SourceProfileName.Trim());
					context = await SPClaimsContext.CreateContextAsync(siteUrl, networkCredential);
					this._sharePointExplorerViewModel._spContextContainer._spContext = context;
					this.BreadCrumbViewModel.SharePointBreadCrumbItems.LastOrDefault<SharePointBreadCrumbTreeItemDataModel>().UniqID = context.Web.ID;
					this.BreadCrumbViewModel.SharePointBreadCrumbItems.LastOrDefault<SharePointBreadCrumbTreeItemDataModel>().ListGuid = context.Web.ID.ToString();
				}
				// Fields are copied into a new item rather than adding currentSite itself, and the
				// category is set to Site whatever currentSite held.
				siteItem.UniqID = currentSite.UniqID;
				siteItem.ListGuid = currentSite.ListGuid;
				siteItem.DisplayName = currentSite.DisplayName;
				siteItem.SiteUrl = currentSite.SiteUrl;
				siteItem.ServerRelativeUrl = currentSite.ServerRelativeUrl;
				siteItem.Icon = currentSite.Icon;
				siteItem.ItemCategory = SharePointItemCategory.Site;
				// The web must be mounted before WebTemplate is read from it.
				SPWebInfo webInfo = await context.GetWebAsync(currentSite.SiteUrl);
				await webInfo.MountAsync();
				if (siteItem.ItemCategory == SharePointItemCategory.SubSite)
				{
					siteItem.ItemSubCategory = SharePointItemSubCategory.SubSite;
				}
				siteItem.WebTemplate = webInfo.WebTemplate;
				this.SharePointItems.Add(siteItem);
				if (context != null)
				{
					// Both tasks share the mounted webInfo and must finish before the finally
					// block clears the loading message.
					await global::System.Threading.Tasks.Task.WhenAll(new global::System.Threading.Tasks.Task[]
					{
						this.FetchListsAsync(webInfo, webInfo.Url, isRoot),
						this.EnumerateSites(webInfo, isRoot)
					});
				}
				context = null;
				siteItem = null;
				webInfo = null;
			}
			catch (Exception ex)
			{
				// Only the exception message is logged; the caller is not told that loading
				// failed.
				LogService.ActiveLogWriter.WriteError(Guid.Empty, HiddenStrings.awx.mye(), HiddenStrings.awx.myj(), new string[]
				{
					ex.Message
				});
			}
			finally
			{
				// Runs on success and on failure, so the loading message set by FetchListsAsync
				// does not remain on screen.
				this._sharePointExplorerViewModel.LoadingMsg = string.Empty;
			}
		}

		private async Task FetchListsAsync(SPWebInfo webInfo, string url, bool isRoot = false)
		{
			try
			{
				this._sharePointExplorerViewModel.LoadingMsg = HiddenStrings.awx.Џ();
				// The traversor calls the callback once per list with the same url and isRoot, and
				// stops through CancelToken.
				await webInfo.GetListTraversorAsync(new Func<ISPListInfo, Task>((ISPListInfo list) => this.AddListAsync(list, url, isRoot)), this.CancelToken.Token);
			}
			catch (Exception ex)
			{
				LogService.ActiveLogWriter.WriteError(Guid.Empty, HiddenStrings.awx.mye(), HiddenStrings.awx.myh(), new string[]
				{
					ex.Message
				});
			}
		}

		/// <summary>
		/// Resets the breadcrumb trail and appends one entry for the web; for a root web the root
		/// items are rebuilt too.
		/// </summary>
		private async Task AddWeb(SPWebInfo web, bool isRoot = false)
		{
			try
			{
				SharePointBreadCrumbTreeItemDataModel breadCrumbItem = new SharePointBreadCrumbTreeItemDataModel();
				// Awaiting the dispatcher call makes the clear finish before the new entry is
				// added below.
				await global::System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(delegate()
				{
					this._breadCrumbViewModel.SharePointBreadCrumbItems.Clear();
					if (isRoot)
					{
						this._breadCrumbViewModel.RootItems.Clear();
					}
				}), new object[0]);
				breadCrumbItem.UniqID = web.ID;
				breadCrumbItem.DisplayName = web.Title;
				breadCrumbItem.ItemCategory = SharePointItemCategory.Site;
				breadCrumbItem.SiteUrl = web.Url;
				global::System.Windows.Media.Imaging.BitmapImage webIcon = null;
				await global::System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(delegate()
				{
					// The icon is built on the UI thread, and webIcon is captured so the item
					// added further down shares the same image.
					webIcon = new global::System.Windows.Media.Imaging.BitmapImage(new Uri(HiddenStrings.awx.nol()));
					breadCrumbItem.Icon = webIcon;
				}), new object[0]);
				// The first entry gets index 0; later entries take the last entry's index plus
				// one, so an index of 2 gives 3.
				if (this._breadCrumbViewModel.SharePointBreadCrumbItems.Count == 0)
				{
					breadCrumbItem.SelectedIndex = this._breadCrumbViewModel.SharePointBreadCrumbItems.Count;
				}
				else
				{
					int num = this._breadCrumbViewModel.SharePointBreadCrumbItems.Select((SharePointBreadCrumbTreeItemDataModel _) => _.SelectedIndex).LastOrDefault<int>();
					num++;
					breadCrumbItem.SelectedIndex = num;
				}
				this._breadCrumbViewModel.SharePointBreadCrumbItems.Add(breadCrumbItem);
				// Only a root web becomes the tail icon and a root item.
				if (isRoot)
				{
					this._breadCrumbViewModel.TailIcon = breadCrumbItem.Icon;
					this._breadCrumbViewModel.RootItems.Add(breadCrumbItem);
				}
				// The web is listed as an item only for subsite migration jobs; other job types
				// show it in the breadcrumb only.
				if (this._parentViewModel._settings.MigrationJobType == JobType.MigrateSubSites)
				{
					SharePointItemModel sharePointItem = new SharePointItemModel();
					sharePointItem.UniqID = breadCrumbItem.UniqID;
					sharePointItem.DisplayName = web.Title;
					sharePointItem.SiteUrl = web.Url;
					sharePointItem.ItemCategory = SharePointItemCategory.Site;
					sharePointItem.Icon = webIcon;
					this.SharePointItems.Add(sharePointItem);
				}
			}
			catch (Exception ex)
			{
				LogService.ActiveLogWriter.WriteError(Guid.Empty, HiddenStrings.awx.mye(), HiddenStrings.awx.myg(), new string[]
				{
					ex.Message
				});
			}
		}

		/// <summary>
		/// Builds an item and a breadcrumb child for one list, and registers the list's icon for
		/// caching when no icon file exists yet for its base template.
		/// </summary>
		private async Task AddListAsync(ISPListInfo list, string url, bool isRoot)
		{
			SharePointItemModel sharePointItem = new SharePointItemModel();
			await global::System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(delegate()
			{
				try
				{
					// The list's ImageUrl is resolved against the site URL after trailing slashes
					// are removed.
					string iconUrl = new Uri(new Uri(url.TrimEnd(new char[]
					{
						'/'
					})), list.ImageUrl).OriginalString;
					// _listIcon is a shared field. If an exception is thrown before this line, the
					// item receives the icon left by the previous list, or null.
					this._listIcon = new global::System.Windows.Media.Imaging.BitmapImage(new Uri(iconUrl));
					string value = Path.Combine(Product.SourceIconFolderPath, list.BaseTemplate.ToString() + HiddenStrings.awx.nif());
					// A cache entry is made only when no icon file exists for this base template
					// and the image is still downloading. Contains relies on SourceIconCache
					// equality to skip duplicates.
					if (!File.Exists(value) && this._listIcon.IsDownloading)
					{
						SourceIconCache sourceIconCache = new SourceIconCache();
						sourceIconCache._icon = this._listIcon;
						sourceIconCache._baseTemplate = list.BaseTemplate;
						if (!this._sourceIconCaches.Contains(sourceIconCache))
						{
							this._sourceIconCaches.Add(sourceIconCache);
						}
						else
						{
							sourceIconCache = null;
						}
						this._listIcon.DownloadCompleted += this.ListIcon_DownloadCompleted;
					}
				}
				catch (Exception)
				{
				}
				sharePointItem.Icon = this._listIcon;
			}), new object[0]);
			// A hidden list still gets an icon but is never added to the items or the breadcrumb.
			if (!list.Hidden)
			{
				sharePointItem.DisplayName = list.Title;
				sharePointItem.ListGuid = list.Id.ToString();
				sharePointItem.SiteUrl = url;
				sharePointItem.Description = list.Description;
				// The count is joined with a suffix string to build display text.
				sharePointItem.ItemCount = list.ItemCount + HiddenStrings.awx.myi();
				sharePointItem.BaseTemplate = list.BaseTemplate.ToString();
				sharePointItem.ItemCategory = SharePointItemCategory.List;
				this.SharePointItems.Add(sharePointItem);
				SharePointBreadCrumbTreeItemDataModel breadCrumbItem = new SharePointBreadCrumbTreeItemDataModel();
				breadCrumbItem.DisplayName = sharePointItem.DisplayName;
				breadCrumbItem.InternalName = sharePointItem.InternalName;
				breadCrumbItem.ListGuid = sharePointItem.ListGuid;
				breadCrumbItem.SiteUrl = sharePointItem.SiteUrl;
				breadCrumbItem.ServerRelativeUrl = sharePointItem.ServerRelativeUrl;
				breadCrumbItem.ItemCategory = sharePointItem.ItemCategory;
				breadCrumbItem.Icon = sharePointItem.Icon;
				breadCrumbItem.BaseTemplate = list.BaseTemplate.ToString();
				await global::System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(delegate()
				{
					// The list becomes a child of the last breadcrumb entry, so an entry such as
					// the one AddWeb adds must already exist.
					this._breadCrumbViewModel.SharePointBreadCrumbItems[this._breadCrumbViewModel.SharePointBreadCrumbItems.Count - 1].ItemChildren.Add(breadCrumbItem);
					if (isRoot)
					{
						this._breadCrumbViewModel.RootItems.Add(breadCrumbItem);
					}
				}), new object[0]);
			}
		}
	}
}
