// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class DockitStrings
    {
        internal const string CannotFindChoiceValuesInField = "Cannot find choice values in field";
        internal const string ChoiceInterpreterCategory = "Choice interpreter category";
        internal const string CidScheme = "Cid scheme";
        internal const string DocumentRelatedUriCategory = "Document related uri category";
        internal const string FileScheme = "File scheme";
        internal const string FtpScheme = "Ftp scheme";
        internal const string GopherScheme = "Gopher scheme";
        internal const string GuidIdIsNotSupportedForChoiceField = "Guid id is not supported for choice field";
        internal const string GuidIdIsNotSupportedForChoiceFieldLog = "Guid id is not supported for choice field log";
        internal const string HtmlValueFormat = "Html value format";
        internal const string HttpScheme = "Http scheme";
        internal const string HttpsScheme = "Https scheme";
        internal const string IdentifierCannotBeUsedForChoiceField = "Identifier cannot be used for choice field";
        internal const string IdentifiersOrNamesNotSupported = "Identifiers or names not supported";
        internal const string InvalidValueForMultiChoiceFieldLog = "Invalid value for multi choice field log";
        internal const string IsNotValidForChoiceField = "Is not valid for choice field";
        internal const string MailtoScheme = "Mailto scheme";
        internal const string MultiChoiceInterpreterCategory = "Multi choice interpreter category";
        internal const string MultiUserFieldValueFormat = "Multi user field value format";
        internal const string MultiUserValuesNotFound = "Multi user values not found";
        internal const string MultiValueItemFormat = "Multi value item format";
        internal const string MultiValueNextItemFormat = "Multi value next item format";
        internal const string MultiValueSeparator = "Multi value separator";
        internal const string MvidScheme = "Mvid scheme";
        internal const string NewsScheme = "News scheme";
        internal const string NextUserIdNameFormat = "Next user id name format";
        internal const string NntpScheme = "Nntp scheme";
        internal const string NullText = "Null text";
        internal const string PictureValueFormat = "Picture value format";
        internal const string SchemeRequired = "Scheme required";
        internal const string TelnetScheme = "Telnet scheme";
        internal const string TooManySeparatedValuesForChoiceField = "Too many separated values for choice field";
        internal const string TooManyValuesForChoiceField = "Too many values for choice field";
        internal const string TooManyValuesForPersonField = "Too many values for person field";
        internal const string TooManyValuesForUserField = "Too many values for user field";
        internal const string UriCannotBeTransformed = "Uri cannot be transformed";
        internal const string UserCannotBeResolved = "User cannot be resolved";
        internal const string UserFieldValueFormat = "User field value format";
        internal const string UserIdNameFormat = "User id name format";
    }
}
