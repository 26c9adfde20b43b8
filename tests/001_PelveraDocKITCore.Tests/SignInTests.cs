using System.Linq;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Utilities.RequestManagement;
using Xunit;

namespace Pelvera.DocKIT.Core.Tests
{
    public class SignInTests
    {
        /// <summary>
        /// J001-13: each position of the credential dialog's list (Windows, Claims, Office 365,
        /// Access Token) reaches the mode it names, and a saved mode selects its own position.
        /// </summary>
        [Fact]
        public void EachSignInListPositionReachesTheModeItNames()
        {
            Assert.Equal(new[] { SPAuthenticationMode.Windows, SPAuthenticationMode.Claims, SPAuthenticationMode.MSOnline, SPAuthenticationMode.ForAccessToken }, Enumerable.Range(0, 4).Select(CredentialDialogModes.ModeAt).ToArray());
            Assert.Equal(3, CredentialDialogModes.PositionOf(SPAuthenticationMode.ForAccessToken));
            Assert.Equal(1, CredentialDialogModes.PositionOf(SPAuthenticationMode.Claims));
        }
    }
}
