// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class Globals
    {
        internal const string DockitA = "http://schemas.microsoft.com/ado/2007/08/dataservices";
        internal const string DockitAccountName = "Dockit account name";
        internal const string DockitAngleSlash = "/";
        internal const string DockitApi = "_api";
        internal const string DockitBackslash = "\\";
        internal const string DockitCalculation = "Dockit calculation";
        internal const string DockitEnsureUserFailed = "Dockit ensure user failed";
        internal const string DockitGetAccNameFailed = "Dockit get acc name failed";
        internal const string DockitGetDocumentAsync = "Dockit get document async";
        internal const string DockitGetDocumentAsyncFailed = "Dockit get document async failed";
        internal const string DockitGetDocumentError = "Dockit get document error";
        internal const string DockitGetFormDigest = "Dockit get form digest";
        internal const string DockitGetLeftPARTERROR = "Dockit get left parterror";
        internal const string DockitGetWebSiteUsersError = "Dockit get web site users error";
        internal const string DockitGlobalAngleSlash = "/";
        internal const string DockitHttp = "http://";
        internal const string DockitHttpSchema = "http";
        internal const string DockitHttps = "https://";
        internal const string DockitIdin0 = "Dockit idin0";
        internal const string DockitIsTextError = "Dockit is text error";
        internal const string DockitJsonCreateAlertFailed = "Dockit json create alert failed";
        internal const string DockitLisp = "Dockit lisp";
        internal const string DockitLocalhost = "localhost";
        internal const string DockitMcsPortDownloadDocumentFileResponse = "Dockit mcs port download document file response";
        internal const string DockitMcsPortDownloadDocumentResponse = "Dockit mcs port download document response";
        internal const string DockitMcsPortDownloadDownstream = "Dockit mcs port download downstream";
        internal const string DockitModernVersion = "16.";
        internal const string DockitN100 = "10.0";
        internal const string DockitN110 = "11.0";
        internal const string DockitN120 = "12.0";
        internal const string DockitN140 = "14.0";
        internal const string DockitN150 = "15.0";
        internal const string DockitN160 = "16.0";
        internal const string DockitN93recipientsmailcc = "Dockit n93recipientsmailcc";
        internal const string DockitN94 = "Dockit n94";
        internal const string DockitN95 = "";
        internal const string DockitN96 = "X-FORMS_BASED_AUTH_ACCEPTED";
        internal const string DockitN98 = "X-RequestForceAuthentication";
        internal const string DockitN99 = "true";
        internal const string DockitNApplicationX = "application/x-www-form-urlencoded";
        internal const string DockitNPersonalS = "/personal/";
        internal const string DockitNTextPlainTextHtml = "text/plain, text/html, */*";
        internal const string DockitOneDriveUsersError = "Dockit one drive users error";
        internal const string DockitOptions = "Dockit options";
        internal const string DockitPersonalSiteUrl = "Dockit personal site url";
        internal const string DockitProcessContextInfoFailed = "Dockit process context info failed";
        internal const string DockitResponseFormDigest = "X-RequestDigest";
        internal const string DockitRomanI = "Dockit roman i";
        internal const string DockitSPWeburl = "SPWebUrl";
        internal const string DockitSharePoint = "Dockit share point";
        internal const string DockitSharePointCookieRetrieval = "Dockit share point cookie retrieval";
        internal const string DockitSin1 = ";#";
        internal const string DockitSin2 = "Dockit sin2";
        internal const string DockitSin3 = "Dockit sin3";
        internal const string DockitSpatom = "atom";
        internal const string DockitSpd = "d";
        internal const string DockitSps0 = "sp";
        internal const string DockitSpsoap0 = "soap";
        internal const string DockitSpsoap1 = "soap12";
        internal const string DockitSpst0 = "m";
        internal const string DockitSpud = "ud";
        internal const string DockitSatom = "http://www.w3.org/2005/Atom";
        internal const string DockitSsps0 = "http://schemas.microsoft.com/sharepoint/soap/";
        internal const string DockitSspudurldspl0 = "http://schemas.microsoft.com/sharepoint/soap/directory/";
        internal const string DockitSspurlspsoap0 = "http://schemas.xmlsoap.org/soap/envelope/";
        internal const string DockitSsst0 = "http://schemas.microsoft.com/ado/2007/08/dataservices/metadata";
        internal const string DockitUnescapeError = "Dockit unescape error";
        internal const string DockitX502 = "f";
        internal const string DockitXml = "xml";
        internal static class String
        {
            internal const string ChecksumByteFormat = "x2";
            internal const string InvalidCharacterMessage = "The name '{0}' contains one of the characters \\ / : * ? \" < > |.";
            internal const string InvalidCharacters = "\\/:*?\"<>|";
        }
    }
}
