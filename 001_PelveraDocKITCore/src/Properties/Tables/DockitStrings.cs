// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class DockitStrings
    {
        internal const string CannotFindChoiceValuesInField = "Cannot find choice values in field";
        internal const string ChoiceInterpreterCategory = "Choice interpreter category";
        internal const string CidScheme = "cid:";
        internal const string DocumentRelatedUriCategory = "Document related uri category";
        internal const string FileScheme = "file://";
        internal const string FtpScheme = "ftp://";
        internal const string GopherScheme = "gopher://";
        internal const string GuidIdIsNotSupportedForChoiceField = "Guid id is not supported for choice field";
        internal const string GuidIdIsNotSupportedForChoiceFieldLog = "Guid id is not supported for choice field log";
        internal const string HtmlValueFormat = "Html value format";
        internal const string HttpScheme = "http://";
        internal const string HttpsScheme = "https://";
        internal const string IdentifierCannotBeUsedForChoiceField = "Identifier cannot be used for choice field";
        internal const string IdentifiersOrNamesNotSupported = "Identifiers or names not supported";
        internal const string InvalidValueForMultiChoiceFieldLog = "Invalid value for multi choice field log";
        internal const string IsNotValidForChoiceField = "Is not valid for choice field";
        internal const string MailtoScheme = "mailto:";
        internal const string MultiChoiceInterpreterCategory = "Multi choice interpreter category";
        internal const string MultiUserFieldValueFormat = "{0}";
        internal const string MultiUserValuesNotFound = "Multi user values not found";
        internal const string MultiValueItemFormat = "{0};#";
        internal const string MultiValueNextItemFormat = ";#{0};#";
        internal const string MultiValueSeparator = ";#";
        internal const string MvidScheme = "mvid:";
        internal const string NewsScheme = "news:";
        internal const string NextUserIdNameFormat = ";#{0};#{1}";
        internal const string NntpScheme = "nntp://";
        internal const string NullText = "Null text";
        internal const string PictureValueFormat = "Picture value format";
        internal const string SchemeRequired = "Scheme required";
        internal const string TelnetScheme = "telnet://";
        internal const string TooManySeparatedValuesForChoiceField = "Too many separated values for choice field";
        internal const string TooManyValuesForChoiceField = "Too many values for choice field";
        internal const string TooManyValuesForPersonField = "Too many values for person field";
        internal const string TooManyValuesForUserField = "Too many values for user field";
        internal const string UriCannotBeTransformed = "Uri cannot be transformed";
        internal const string UserCannotBeResolved = "User cannot be resolved";
        internal const string UserFieldValueFormat = "{0}";
        internal const string UserIdNameFormat = "{0};#{1}";
    }
}
