namespace Pelvera.Dockit.Services15.Tests
{
    using System;
    using System.IO;
    using System.Linq;
    using System.Text;
    using System.Web;
    using Microsoft.SharePoint;
    using Xunit;
    using Details = Pelvera.Dockit.Services15.SPMetadataUpdaterService.SPMetadataUpdateDetails;

    /// <summary>
    /// The web methods run as in a request to a web of the farm stand-in; each test has a SharePoint
    /// stand-in server of its own, whose data the farm stand-in works on.
    /// </summary>
    public sealed class SPMetadataUpdaterServiceTests : IDisposable
    {
        private readonly StandIn standIn = new StandIn();

        public SPMetadataUpdaterServiceTests()
        {
            Environment.SetEnvironmentVariable("SPFARM_STANDIN", this.standIn.Server.BaseUrl);
            Environment.SetEnvironmentVariable("SPFARM_DATA", this.standIn.Folder);
        }

        public void Dispose() { this.standIn.Dispose(); }

        private static SPWeb OpenWeb(String webUrl)
        {
            HttpContext.Current = new HttpContext(new HttpRequest(String.Empty, webUrl + "/_vti_bin/XPlicaListManagement.asmx", String.Empty), new HttpResponse(TextWriter.Null));
            return SPContext.Current.Web;
        }

        private String NewWebApplicationUrl() { return this.standIn.Server.BaseUrl + "/sites/team"; }

        private static SPListItem AddTask(SPWeb web, Boolean versioning, params String[] titles)
        {
            web.Lists.Add("Notes", String.Empty, SPListTemplateType.GenericList);
            SPList list = web.Lists["Notes"];
            list.EnableVersioning = versioning;
            SPListItem item = list.AddItem(null, SPFileSystemObjectType.File);
            foreach (String title in titles)
            {
                item["Title"] = title;
                item.Update();
            }
            return item;
        }

        [Fact]
        public void UpdateListItemSystemMetadata_IsRefusedAndTheItemKeepsItsMetadata()
        {
            SPWeb web = OpenWeb(NewWebApplicationUrl());
            SPListItem item = AddTask(web, false, "Report");
            Object modified = item["Modified"];
            var service = new SPMetadataUpdaterService { UpdaterHeader = new SPMetadataUpdaterHeader { ServiceTicket = Guid.NewGuid().ToString(), RequestToken = "token", RequestParity = "parity" } };
            var details = new Details
            {
                UpdateType = SPMetadataUpdaterService.SPMetadataUpdateType.UpdateSystemDates,
                SystemDateUpdateType = SPMetadataUpdaterService.SPSystemDateUpdateType.UpdateLastModified,
                Modified = new DateTime(2001, 2, 3, 4, 5, 6, DateTimeKind.Utc),
            };

            Assert.ThrowsAny<Exception>(() => service.UpdateListItemSystemMetadata(item.Url, details));
            Assert.Equal(modified, web.GetListItem(item.Url)["Modified"]);
        }

        [Fact]
        public void AddAttachment_StoresTheFileThatRemoveAttachmentThenTakesAway()
        {
            SPWeb web = OpenWeb(NewWebApplicationUrl());
            SPListItem item = AddTask(web, false, "Report");
            var service = new SPMetadataUpdaterService();

            Assert.Throws<System.Web.Services.Protocols.SoapException>(() => service.RemoveAttachment(item.Url, "notes.txt"));
            service.AddAttachment(item.Url, "notes.txt", Encoding.UTF8.GetBytes("minutes"));
            service.RemoveAttachment(item.Url, "notes.txt");
            Assert.Throws<System.Web.Services.Protocols.SoapException>(() => service.RemoveAttachment(item.Url, "notes.txt"));
        }

        [Fact]
        public void GetVersions_ReturnsEachVersionNewestFirstWithItsValues()
        {
            SPWeb web = OpenWeb(NewWebApplicationUrl());
            SPListItem item = AddTask(web, true, "Draft", "Final");

            var versions = new SPMetadataUpdaterService().GetVersions(item.Url, out String errorMessage);

            Assert.Equal(String.Empty, errorMessage);
            Assert.Equal(new[] { "2.0", "1.0" }, versions.Select(v => v.versionID));
            Assert.Equal(new[] { "Final", "Draft" }, versions.Select(v => v.metadataTable.Single(f => f.fieldName == "Title").value));
            Assert.Equal(web.CurrentUser.LoginName, versions[0].metadataTable.Single(f => f.fieldName == "Editor").value);
        }

        [Fact]
        public void CreateAlerts_StoresAlertsThatGetAlertsReturns()
        {
            SPWeb web = OpenWeb(NewWebApplicationUrl());
            AddTask(web, false, "Report");
            var alert = new SPMetadataUpdaterService.AlertDetail
            {
                Title = "Task changes", UserName = web.CurrentUser.LoginName, ListName = "Notes", AlertTemplate = "GenericList",
                AlertType = (int)SPAlertType.List, EventType = (int)SPEventType.Modify, DeliveryChannel = (int)SPAlertDeliveryChannels.Email,
            };
            var service = new SPMetadataUpdaterService();

            var errors = service.CreateAlerts(new[] { alert }.ToList(), out String logMessage, out var status);
            var alerts = service.GetAlerts(out String errorMessage);

            Assert.Empty(errors);
            Assert.Equal(String.Empty, logMessage + errorMessage);
            var stored = Assert.Single(alerts);
            Assert.Equal(new[] { "Task changes", "Notes", web.CurrentUser.LoginName, "GenericList" }, new[] { stored.Title, stored.ListName, stored.UserName, stored.AlertTemplate });
            Assert.Equal((int)SPEventType.Modify, stored.EventType);
        }

        // Each alert takes its list and user from its own detail only: a custom alert names no list,
        // and a detail that names no user makes no alert.
        [Fact]
        public void CreateAlerts_TakesNoListOrUserFromTheDetailBefore()
        {
            SPWeb web = OpenWeb(NewWebApplicationUrl());
            AddTask(web, false, "Report");
            Func<String, SPAlertType, String, String, SPMetadataUpdaterService.AlertDetail> detail = (title, type, listName, userName) => new SPMetadataUpdaterService.AlertDetail
            {
                Title = title, AlertType = (int)type, ListName = listName, UserName = userName, AlertTemplate = "GenericList", MatchID = Guid.NewGuid().ToString(),
            };
            var details = new[] { detail("Note changes", SPAlertType.List, "Notes", web.CurrentUser.LoginName), detail("Custom", SPAlertType.Custom, null, web.CurrentUser.LoginName), detail("Nobody's", SPAlertType.List, "Notes", null) };

            var errors = new SPMetadataUpdaterService().CreateAlerts(details.ToList(), out String logMessage, out var status);

            Assert.Empty(errors);
            Assert.Equal(String.Empty, logMessage);
            Assert.Equal(new[] { "Note changes", "Custom" }, web.Alerts.Cast<SPAlert>().Select(a => a.Title));
        }

        // A meeting link leaves the event list's versioning on, as it was, even when the link fails.
        [Fact]
        public void LinkWithMeeting_LeavesTheListsVersioningOn()
        {
            SPWeb web = OpenWeb(NewWebApplicationUrl());
            SPListItem item = AddTask(web, true, "Review");

            new SPMetadataUpdaterService().LinkWithMeeting("Review", item.ParentList.ID.ToString(), 1, out String errorMessage);

            Assert.True(web.Lists["Notes"].EnableVersioning);
        }

        // Site collections and the upload limit are changed with the farm account's rights, so a
        // call without a valid header is refused and makes no site.
        [Fact]
        public void ElevatedChangesWithoutAValidHeaderAreRefused()
        {
            String webApplicationUrl = this.standIn.Server.BaseUrl;
            OpenWeb(webApplicationUrl);
            var forged = new SPMetadataUpdaterService { UpdaterHeader = new SPMetadataUpdaterHeader { ServiceTicket = Guid.NewGuid().ToString(), RequestToken = "token", RequestParity = "parity" } };

            foreach (var service in new[] { new SPMetadataUpdaterService(), forged })
                Assert.NotEqual(String.Empty, service.CreateSiteCollection(webApplicationUrl, "/sites/hr", "HR", "People", 1033, "STS#0", "CONTOSO\\ann", "Ann", "ann@contoso.test"));
            OpenWeb(webApplicationUrl + "/sites/hr");
            Assert.NotEqual("/sites/hr", new SPMetadataUpdaterService().GetSiteCollection().SiteCollectionURL);
            Assert.ThrowsAny<Exception>(() => forged.SetMaximumUploadSize(10));
        }

        // A solution name that leaves the server's temporary folder is refused before anything is
        // written there or added to the farm.
        [Fact]
        public void SolutionNameOutsideTheTemporaryFolderIsRefused()
        {
            OpenWeb(NewWebApplicationUrl());
            String name = "../escape-" + Guid.NewGuid().ToString("N") + ".wsp";
            var service = new SPMetadataUpdaterService();

            Assert.ThrowsAny<Exception>(() => service.SaveWSPDocument(Encoding.UTF8.GetBytes("package"), name));
            Assert.ThrowsAny<Exception>(() => service.GetWSPDocument(name));
            Assert.False(File.Exists(Path.Combine(Path.GetTempPath(), name)));
            Assert.DoesNotContain(name, service.GetFeaturesList());
        }

        // Overwrite check-in checks a checked-out document in; a document nobody has checked out
        // is reported as a fault.
        [Fact]
        public void OverwriteCheckIn_ChecksInACheckedOutDocumentAndFaultsOtherwise()
        {
            SPWeb web = OpenWeb(NewWebApplicationUrl());
            var service = new SPMetadataUpdaterService();

            Assert.True(service.OverwriteCheckIn("/sites/team/Docs/out.txt", "done"));
            Assert.Equal(SPFile.SPCheckOutType.None, web.GetFile("/sites/team/Docs/out.txt").CheckOutType);
            Assert.Throws<System.Web.Services.Protocols.SoapException>(() => service.OverwriteCheckIn("/sites/team/Docs/in.txt", "done"));
        }

        // Without an item address a new item is added to the list; with one, that item is saved.
        // Either way the saved item's address comes back.
        [Theory]
        [InlineData(false)]
        [InlineData(true)]
        public void AddOrUpdateListItem_AddsWithoutAnItemUrlAndSavesTheGivenItemOtherwise(Boolean existing)
        {
            SPWeb web = OpenWeb(NewWebApplicationUrl());
            Int32 before = web.Lists["Tasks"].Items.Count;
            String itemUrl = existing ? web.Lists["Tasks"].Items[0].Url : String.Empty;

            String saved = new SPMetadataUpdaterService().AddOrUpdateListItem("/sites/team/Lists/Tasks", null, itemUrl, false, null, new Details { UpdateType = SPMetadataUpdaterService.SPMetadataUpdateType.UpdateNone });

            Assert.Equal(existing ? before : before + 1, web.Lists["Tasks"].Items.Count);
            Assert.Equal(existing ? itemUrl : web.Lists["Tasks"].Items[before].Url, saved);
        }
    }
}
