/*
 * Computes an MD5 hash of a byte range and returns it either as Base64 or as text built byte by
 * byte with a shared format; on any failure it logs the error and returns an empty string.
 */
using System;
using System.Text;
using System.Security.Cryptography;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.Core.Utilities
{
    public static class ChecksumGenerator
    {
        public static string GetContentMD5(byte[] buffer, int offset, int length, bool useBase64 = true)
        {
            try
            {
                using (var md5 = new MD5CryptoServiceProvider())
                {
                    // A range that runs past the end of the buffer throws here and ends in the
                    // catch.
                    var bytes = md5.ComputeHash(buffer, offset, length);

                    if (useBase64)
                    {
                        return Convert.ToBase64String(bytes);
                    }

                    var builder = new StringBuilder(1024);
                    // Each of the 16 hash bytes passes through the format string in order.
                    for (var i = 0; i < bytes.Length; i++)
                    {
                        builder.AppendFormat(Globals.String.ChecksumByteFormat, bytes[i]);
                    }
                    return builder.ToString();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Data.LogConstants.CoreUtilitiesCateogy, Data.LogConstants.UtilitesNameSpace, ex.Message);
            }
            return string.Empty;
        }
    }
}
