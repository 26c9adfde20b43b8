// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core.Utilities
{
    internal static partial class ResourceManager
    {
        internal const string N000000 = "N000000";
        internal const string N0000CC = "N0000 cc";
        internal const string N006600 = "N006600";
        internal const string N006699 = "N006699";
        internal const string N008080 = "N008080";
        internal const string N03A9F4 = "N03 a9 f4";
        internal const string N1132R = "N1132 r";
        internal const string N1ABC9E = "N1 abc9 e";
        internal const string N1F497D = "N1 f497 d";
        internal const string N334526 = "N334526";
        internal const string N3498DB = "N3498 db";
        internal const string N3BABFF = "N3 babff";
        internal const string N3F3F3F = "N3 f3 f3 f";
        internal const string N3FA3A4 = "N3 fa3 a4";
        internal const string N494949 = "N494949";
        internal const string N4DD0E1 = "N4 dd0 e1";
        internal const string N515151 = "N515151";
        internal const string N64B5F6 = "N64 b5 f6";
        internal const string N663300 = "N663300";
        internal const string N66BB6A = "N66 bb6 a";
        internal const string N7030A0 = "N7030 a0";
        internal const string N77E3B5 = "N77 e3 b5";
        internal const string N7E57C2 = "N7 e57 c2";
        internal const string N808080 = "N808080";
        internal const string N8C6A58 = "N8 c6 a58";
        internal const string N929492 = "N929492";
        internal const string N9575CD = "N9575 cd";
        internal const string N9999D0 = "N9999 d0";
        internal const string N99EA87 = "N99 ea87";
        internal const string N99FF99 = "N99 ff99";
        internal const string N9B25AE = "N9 b25 ae";
        internal const string NB7171D = "Nb7171 d";
        internal const string NCCC0DA = "Nccc0 da";
        internal const string NDD8F6C = "Ndd8 f6 c";
        internal const string NDE1212 = "Nde1212";
        internal const string NEBEFEB = "Nebefeb";
        internal const string NEF5350 = "Nef5350";
        internal const string NEF76CC = "Nef76 cc";
        internal const string NF06292 = "Nf06292";
        internal const string NF076CC = "Nf076 cc";
        internal const string NFABC06 = "Nfabc06";
        internal const string NFD9900 = "Nfd9900";
        internal const string NFF1B71 = "Nff1 b71";
        internal const string NFF1DDC = "Nff1 ddc";
        internal const string NFFD485 = "Nffd485";
        internal const string NFFFF59 = "Nffff59";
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
        internal const string fmturiMx = "Fmturi mx";
        internal const string fmturiX14ac = "Fmturi x14ac";
        internal const string mGainRelationExpression = "M gain relation expression";
        internal const string mediumStyleLight = "Medium style light";
        internal const string mx = "Mx";
        internal const string pivotStyleMedium = "Pivot style medium";
        internal const string schemeMinor = "Scheme minor";
        internal const string x14ac = "X14ac";
    }
}
