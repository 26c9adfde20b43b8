using System;
using System.IO;
using System.Linq;
using System.Net;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Utilities.RequestManagement;
using SharePointStandIn;
using Xunit;

namespace Pelvera.DocKIT.Core.Tests
{
    public class SignInTests
    {
        /// <summary>
        /// Each position of the credential dialog's list (Windows, Claims, Office 365,
        /// Access Token) reaches the mode it names, and a saved mode selects its own position.
        /// </summary>
        [Fact]
        public void EachSignInListPositionReachesTheModeItNames()
        {
            Assert.Equal(new[] { SPAuthenticationMode.Windows, SPAuthenticationMode.Forms, SPAuthenticationMode.MSOnline, SPAuthenticationMode.ForAccessToken }, Enumerable.Range(0, 4).Select(CredentialDialogModes.ModeAt).ToArray());
            Assert.Equal(3, CredentialDialogModes.PositionOf(SPAuthenticationMode.ForAccessToken));
            Assert.Equal(1, CredentialDialogModes.PositionOf(SPAuthenticationMode.Forms));
        }

        /// <summary>
        /// On premises: the Claims entry signs in through the site's authentication service
        /// with the user's name and password, and gets the site's cookie.
        /// </summary>
        [Fact]
        public void TheClaimsEntryGetsTheSitesCookie()
        {
            using (var server = StandInServer.StartOnFreePort(Path.Combine(Path.GetTempPath(), "signin-" + Guid.NewGuid().ToString("N"))))
            {
                server.Seed("{\"Sites\":[{\"RootWeb\":{\"Title\":\"Team\",\"ServerRelativeUrl\":\"/sites/t\"}}]}");
                Cookie cookie = SPClaimsContext.GetCookie(server.BaseUrl + "/sites/t", CredentialDialogModes.ModeAt(1), new NetworkCredential("ann", "secret"));
                Assert.Equal("FedAuth", cookie?.Name);
            }
        }
    }
}
