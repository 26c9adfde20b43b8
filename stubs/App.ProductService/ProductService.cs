// Stand-in for the product's licence library (App.ProductService), which is not part of this
// program. It holds no licence data, so it always refuses: every calibration request fails, and
// Verify and the guarded web methods deny.
namespace App
{
    using System;

    public static class ProductService
    {
        public static String GetCalibrator(String parity)
        {
            throw new InvalidOperationException("The licence service is not available.");
        }
    }
}
