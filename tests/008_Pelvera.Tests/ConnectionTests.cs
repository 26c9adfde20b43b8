using Pelvera.DocKIT.UX.ViewModel;
using Xunit;

namespace DockitMigrator.Tests
{
    // J008-5 / J008-6: a new job connects only once its name passes the connection panel's
    // check, since the name becomes the job's folder and file names.
    public class ConnectionTests
    {
        [Fact]
        public void JobNameMustFitAFolderName()
        {
            Assert.Equal(string.Empty, Validate.validation("Finance 2024 move"));
            Assert.NotEqual(string.Empty, Validate.validation(new string('a', 101)));
            Assert.NotEqual(string.Empty, Validate.validation("Finance: 2024"));
            Assert.NotEqual(string.Empty, Validate.validation("Finance/2024"));
        }
    }
}
