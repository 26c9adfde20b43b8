/*
 * Produces an encrypted request value by handing a fixed directory-style string, together with
 * fixed passphrase, salt, iteration, vector and key-size settings, to the shared AES helper.
 */
using Pelvera.DocKIT.Core.Utilities;

namespace SPUIManagement.Wizards
{
  class RequestParityProvider
  {
    private const string parity = "cn=Remoting,cn=ObjectModel,ou=ROM,O=Example Software Co,rt=RPC,rt=SOAP,rp=ManageRequest";

    private const string PASSPHRASE = "<passphrase>";

    private const string SALTVALUE = "<salt>";

    private const int PARITY_ITERATIONS = 367;

    private const string INITVECTOR = "<init-vector-16c>";

    private const short KEYSIZE = 256;

    /// <summary>
    /// Recomputes the value on each call, because nothing is cached.
    /// </summary>
    internal static string GetRequestParity()
    {
      return Cryptographer.AesEncrypt(parity, PASSPHRASE, SALTVALUE, PARITY_ITERATIONS, INITVECTOR, KEYSIZE);
    }
  }
}
