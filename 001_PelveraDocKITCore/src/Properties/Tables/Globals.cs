// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class Globals
    {
        internal const string DockitA = "Dockit a";
        internal const string DockitAccountName = "Dockit account name";
        internal const string DockitAngleSlash = "Dockit angle slash";
        internal const string DockitApi = "Dockit api";
        internal const string DockitBackslash = "Dockit backslash";
        internal const string DockitCalculation = "Dockit calculation";
        internal const string DockitEnsureUserFailed = "Dockit ensure user failed";
        internal const string DockitGetAccNameFailed = "Dockit get acc name failed";
        internal const string DockitGetDocumentAsync = "Dockit get document async";
        internal const string DockitGetDocumentAsyncFailed = "Dockit get document async failed";
        internal const string DockitGetDocumentError = "Dockit get document error";
        internal const string DockitGetFormDigest = "Dockit get form digest";
        internal const string DockitGetLeftPARTERROR = "Dockit get left parterror";
        internal const string DockitGetWebSiteUsersError = "Dockit get web site users error";
        internal const string DockitGlobalAngleSlash = "Dockit global angle slash";
        internal const string DockitHttp = "Dockit http";
        internal const string DockitHttpSchema = "Dockit http schema";
        internal const string DockitHttps = "Dockit https";
        internal const string DockitIdin0 = "Dockit idin0";
        internal const string DockitIsTextError = "Dockit is text error";
        internal const string DockitJsonCreateAlertFailed = "Dockit json create alert failed";
        internal const string DockitLisp = "Dockit lisp";
        internal const string DockitLocalhost = "Dockit localhost";
        internal const string DockitMcsPortDownloadDocumentFileResponse = "Dockit mcs port download document file response";
        internal const string DockitMcsPortDownloadDocumentResponse = "Dockit mcs port download document response";
        internal const string DockitMcsPortDownloadDownstream = "Dockit mcs port download downstream";
        internal const string DockitModernVersion = "Dockit modern version";
        internal const string DockitN100 = "Dockit n100";
        internal const string DockitN110 = "Dockit n110";
        internal const string DockitN120 = "Dockit n120";
        internal const string DockitN140 = "Dockit n140";
        internal const string DockitN150 = "Dockit n150";
        internal const string DockitN160 = "Dockit n160";
        internal const string DockitN93recipientsmailcc = "Dockit n93recipientsmailcc";
        internal const string DockitN94 = "Dockit n94";
        internal const string DockitN95 = "Dockit n95";
        internal const string DockitN96 = "Dockit n96";
        internal const string DockitN98 = "Dockit n98";
        internal const string DockitN99 = "Dockit n99";
        internal const string DockitNApplicationX = "Dockit napplication x";
        internal const string DockitNPersonalS = "Dockit npersonal s";
        internal const string DockitNTextPlainTextHtml = "Dockit ntext plain text html";
        internal const string DockitOneDriveUsersError = "Dockit one drive users error";
        internal const string DockitOptions = "Dockit options";
        internal const string DockitPersonalSiteUrl = "Dockit personal site url";
        internal const string DockitProcessContextInfoFailed = "Dockit process context info failed";
        internal const string DockitResponseFormDigest = "Dockit response form digest";
        internal const string DockitRomanI = "Dockit roman i";
        internal const string DockitSPWeburl = "Dockit spweburl";
        internal const string DockitSharePoint = "Dockit share point";
        internal const string DockitSharePointCookieRetrieval = "Dockit share point cookie retrieval";
        internal const string DockitSin1 = "Dockit sin1";
        internal const string DockitSin2 = "Dockit sin2";
        internal const string DockitSin3 = "Dockit sin3";
        internal const string DockitSpd = "Dockit spd";
        internal const string DockitSps0 = "Dockit sps0";
        internal const string DockitSpsoap0 = "Dockit spsoap0";
        internal const string DockitSpsoap1 = "Dockit spsoap1";
        internal const string DockitSpst0 = "Dockit spst0";
        internal const string DockitSpud = "Dockit spud";
        internal const string DockitSsps0 = "Dockit ssps0";
        internal const string DockitSspudurldspl0 = "Dockit sspudurldspl0";
        internal const string DockitSspurlspsoap0 = "Dockit sspurlspsoap0";
        internal const string DockitSsst0 = "Dockit ssst0";
        internal const string DockitUnescapeError = "Dockit unescape error";
        internal const string DockitX502 = "Dockit x502";
        internal const string DockitXml = "Dockit xml";
        internal static class String
        {
            internal const string ChecksumByteFormat = "x2";
            internal const string InvalidCharacterMessage = "The name '{0}' contains one of the characters \\ / : * ? \" < > |.";
            internal const string InvalidCharacters = "\\/:*?\"<>|";
        }
    }
}
