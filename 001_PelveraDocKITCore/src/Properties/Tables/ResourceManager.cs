// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core.Utilities
{
    internal static partial class ResourceManager
    {
        internal const string N000000 = "FF000000";
        internal const string N0000CC = "FF0000CC";
        internal const string N006600 = "FF006600";
        internal const string N006699 = "FF006699";
        internal const string N008080 = "FF008080";
        internal const string N03A9F4 = "FF03A9F4";
        internal const string N1132R = "N1132 r";
        internal const string N1ABC9E = "FF1ABC9E";
        internal const string N1F497D = "FF1F497D";
        internal const string N334526 = "FF334526";
        internal const string N3498DB = "FF3498DB";
        internal const string N3BABFF = "FF3BABFF";
        internal const string N3F3F3F = "FF3F3F3F";
        internal const string N3FA3A4 = "FF3FA3A4";
        internal const string N494949 = "FF494949";
        internal const string N4DD0E1 = "FF4DD0E1";
        internal const string N515151 = "FF515151";
        internal const string N64B5F6 = "FF64B5F6";
        internal const string N663300 = "FF663300";
        internal const string N66BB6A = "FF66BB6A";
        internal const string N7030A0 = "FF7030A0";
        internal const string N77E3B5 = "FF77E3B5";
        internal const string N7E57C2 = "FF7E57C2";
        internal const string N808080 = "FF808080";
        internal const string N8C6A58 = "FF8C6A58";
        internal const string N929492 = "FF929492";
        internal const string N9575CD = "FF9575CD";
        internal const string N9999D0 = "FF9999D0";
        internal const string N99EA87 = "FF99EA87";
        internal const string N99FF99 = "FF99FF99";
        internal const string N9B25AE = "FF9B25AE";
        internal const string NB7171D = "FFB7171D";
        internal const string NCCC0DA = "FFCCC0DA";
        internal const string NDD8F6C = "FFDD8F6C";
        internal const string NDE1212 = "FFDE1212";
        internal const string NEBEFEB = "FFEBEFEB";
        internal const string NEF5350 = "FFEF5350";
        internal const string NEF76CC = "FFEF76CC";
        internal const string NF06292 = "FFF06292";
        internal const string NF076CC = "FFF076CC";
        internal const string NFABC06 = "FFFABC06";
        internal const string NFD9900 = "FFFD9900";
        internal const string NFF1B71 = "FFFF1B71";
        internal const string NFF1DDC = "FFFF1DDC";
        internal const string NFFD485 = "FFFFD485";
        internal const string NFFFF59 = "FFFFFF59";
        internal const string RGB39 = "Rgb39";
        internal const string RGB40 = "Rgb40";
        internal const string RGB41 = "Rgb41";
        internal const string RGB42 = "Rgb42";
        internal const string RGB43 = "Rgb43";
        internal const string RGB44 = "Rgb44";
        internal const string RGB45 = "Rgb45";
        internal const string RGB46 = "Rgb46";
        internal const string RGB47 = "Rgb47";
        internal const string RGB50 = "Rgb50";
        internal const string RGB51 = "Rgb51";
        internal const string RGB52 = "Rgb52";
        internal const string RGB53 = "Rgb53";
        internal const string RGB54 = "Rgb54";
        internal const string RGB55 = "Rgb55";
        internal const string RGB56 = "Rgb56";
        internal const string fmtriId2 = "Fmtri id2";
        internal const string fmturiMx = "http://schemas.microsoft.com/office/mac/excel/2008/main";
        internal const string fmturiX14ac = "http://schemas.microsoft.com/office/spreadsheetml/2009/9/ac";
        internal const string mGainRelationExpression = ":";
        internal const string mediumStyleLight = "TableStyleMedium2";
        internal const string mx = "mx";
        internal const string pivotStyleMedium = "PivotStyleLight16";
        internal const string schemeMinor = "Calibri";
        internal const string x14ac = "x14ac";
    }
}
