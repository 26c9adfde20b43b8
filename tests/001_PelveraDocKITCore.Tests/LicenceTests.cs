using Xunit;

namespace Pelvera.DocKIT.Core.Tests
{
    [Collection("Core")]
    public class LicenceTests
    {
        [Fact]
        public void WithoutALicenceTheCheckRefusesAndNoDataUnitsAreLeft()
        {
            var manager = new ProductLicenseManager();

            Assert.False(manager.CheckLicense());
            Assert.Equal(EvalTypes.Expired, Product.EvalType);
            Assert.Equal(0, Product.LicensedUnitsInGB);
            Assert.False(Product.UnlimitedUnitsPurchased);
            // The statistics allow no bytes, so a run would end at the data allowance too.
            Assert.False(EvalRestrictor.IsDataUnitsAvailable);
        }
    }
}
