/*
 * Produces the request parity value by passing a fixed text, passphrase, salt, init vector, key
 * size and key strength to Cryptographer.AesEncrypt. The class holds no instance state, so the
 * static method is called without creating an object.
 */
#region Reference

using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.SharePoint.Remoting;
using Pelvera.DocKIT.Utilities.Text;
#endregion

namespace Pelvera.DocKIT.UX.ViewModel
{
    public class SharePointOnPremiseItemsViewModel
    {
        private const string _MANAGEREQUEST_PARITY = "cn=Remoting,cn=ObjectModel,ou=ROM,O=Sample Org,rt=RPC,rt=SOAP,rp=ManageRequest";
        private const string _MANAGEREQUEST_PARITY_SALT = "<salt>";
        private const string _MANAGEREQUEST_PARITY_VI = "<init-vector>";
        private const int _MANAGEREQUEST_PARITY_KEYSIZE = 367;
        private const string _MANAGEREQUEST_PARITY_PASSPHRASE = "<passphrase>";
        private const int _MANAGEREQUEST_PARITY_KEYSTRENGH = 256;

        /// <summary>
        /// The value is computed on every call from the same constants and is not cached here.
        /// </summary>
        public static string GetRequestParity()
        {
            return Cryptographer.AesEncrypt(_MANAGEREQUEST_PARITY, _MANAGEREQUEST_PARITY_PASSPHRASE, _MANAGEREQUEST_PARITY_SALT, _MANAGEREQUEST_PARITY_KEYSIZE, _MANAGEREQUEST_PARITY_VI, _MANAGEREQUEST_PARITY_KEYSTRENGH);
        }

    }
}
