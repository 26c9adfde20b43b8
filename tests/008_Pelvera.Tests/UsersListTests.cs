using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.ViewModel;
using SharePointStandIn;
using Xunit;

namespace DockitMigrator.Tests
{
    // Under Mono a view model with window-library fields stays unloadable for good once a scan of
    // all the program's types (the task scheduler's class finder, which a job list test reaches)
    // meets it before it was first loaded, so the connection view models load as the tests start.
    internal static class ViewModelsFirst
    {
        [System.Runtime.CompilerServices.ModuleInitializer]
        internal static void Load() => System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(SPConnectionViewModel).TypeHandle);
    }

    [Collection("user data folder")]
    public class UsersListTests
    {
        // A OneDrive connection lists the site's people from its user information list;
        // site admins, SharePoint groups and domain groups stay out.
        [Fact]
        public void OneDriveUserListHoldsThePeopleWhoAreNoAdmins()
        {
            string data = Path.Combine(Path.GetTempPath(), "users-" + Guid.NewGuid().ToString("N"));
            LogService.CreateLogWriter(Directory.CreateDirectory(data).FullName, "Users", new Dictionary<string, string>());
            try
            {
                using (var server = StandInServer.StartOnFreePort(Path.Combine(data, "farm")))
                {
                    server.Seed("{\"Sites\":[{\"RootWeb\":{\"Title\":\"Team\",\"ServerRelativeUrl\":\"/sites/team\"},\"Users\":[" +
                        "{\"Id\":1,\"LoginName\":\"i:0#.f|membership|admin@contoso.com\",\"Title\":\"Admin\",\"IsSiteAdmin\":true}," +
                        "{\"Id\":7,\"LoginName\":\"i:0#.f|membership|bob@contoso.com\",\"Title\":\"Bob\",\"Email\":\"bob@contoso.com\"}," +
                        "{\"Id\":8,\"LoginName\":\"i:0#.f|membership|eve@contoso.com\",\"Title\":\"Eve\",\"Email\":\"eve@contoso.com\"}," +
                        "{\"Id\":9,\"LoginName\":\"c:0t.c|tenant|staff\",\"Title\":\"Staff\",\"PrincipalType\":4}]," +
                        "\"Groups\":[{\"Id\":20,\"Title\":\"Team Members\"}]}]}");
                    var cookies = new CookieContainer();
                    cookies.Add(new Uri(server.BaseUrl), new Cookie("StandInUser", "admin@contoso.com"));
                    var connection = new SPConnectionPanelViewModel()._spConnectionViewModel;
                    using (var context = SPOnlineClaimsContext.CreateContextAsync(server.BaseUrl + "/sites/team", cookies).Result)
                    {
                        context.GetWebAsync(server.BaseUrl + "/sites/team").Wait();
                        connection.LoadUsers(context);
                    }
                    Assert.Equal(new[] { "Bob|7|bob@contoso.com|i:0#.f|membership|bob@contoso.com", "Eve|8|eve@contoso.com|i:0#.f|membership|eve@contoso.com" },
                        connection.UserItems.Select(u => string.Join("|", u.UserName, u.UserID, u.UserEmail, u.UserAccountName)).OrderBy(u => u));
                }
            }
            finally
            {
                LogService.CloseLogWriter();
                Directory.Delete(data, true);
            }
        }
    }
}

namespace System.Runtime.CompilerServices
{
    [AttributeUsage(AttributeTargets.Method, Inherited = false)]
    internal sealed class ModuleInitializerAttribute : Attribute { }
}
