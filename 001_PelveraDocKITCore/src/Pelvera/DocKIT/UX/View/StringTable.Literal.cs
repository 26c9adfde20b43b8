/*
 * Maps each of the numbered accessors Literal001 through Literal416 to one fixed slice of the
 * shared byte array Blob, and turns that slice into a string through the class's TextEncoding
 * member. Each accessor passes a start offset and a byte count. The text it returns therefore
 * depends only on what Blob holds and on how TextEncoding decodes it. Nothing in these methods
 * caches or stores a result, so every call decodes again. Slices can overlap, nest, share a start
 * or sit end to end, so one stretch of bytes can feed several accessors. Blob must be filled and
 * TextEncoding set before any accessor runs.
 */
using System.Text;
using System.Runtime.CompilerServices;

namespace Pelvera.DocKIT.UX.View {
    public sealed partial class StringTable {

        /// <summary>
        /// Literal001 shows the pattern that all 416 accessors share: one GetString call over a
        /// fixed slice, stored in a local and returned unchanged. Here the slice starts at byte
        /// 69862 and covers 20 bytes, so it ends before 69882 (69862 + 20). Editing an accessor's
        /// offset or count changes only that accessor's text. Editing the bytes in Blob changes
        /// every accessor whose slice covers them.
        /// </summary>
        internal static string Literal001() {
            string result;
            // The second argument is the start index into Blob and the third is the number of
            // bytes to decode, as in the Encoding.GetString(byte[], int, int) overload. Both
            // values are fixed here, so start + count must stay within Blob's length. Across the
            // whole table the slice that ends last is Literal347's: 251962 + 20 = 251982. Blob
            // must hold at least that many bytes for every accessor to be callable.
            result = TextEncoding.GetString(Blob, 69862, 20);
            // The string is handed back exactly as decoded. The methods do no trimming, null check
            // or caching, so repeated calls decode the same bytes again each time.
            return result;
        }

        /// <summary>
        /// Literal002 reads bytes 66432 to 66447. No other slice in this table touches that range;
        /// the nearest are Literal022, which ends at 65666, and Literal368, which starts at 67114.
        /// </summary>
        internal static string Literal002() {
            string result;
            result = TextEncoding.GetString(Blob, 66432, 16);
            return result;
        }

        internal static string Literal003() {
            string result;
            result = TextEncoding.GetString(Blob, 15774, 16);
            return result;
        }

        internal static string Literal004() {
            string result;
            result = TextEncoding.GetString(Blob, 15180, 28);
            return result;
        }

        internal static string Literal005() {
            string result;
            result = TextEncoding.GetString(Blob, 39128, 42);
            return result;
        }

        internal static string Literal006() {
            string result;
            result = TextEncoding.GetString(Blob, 41090, 18);
            return result;
        }

        /// <summary>
        /// Literal007 covers 40202 to 40225 and sits between two neighbours with no gap. Literal220
        /// (40182, 20 bytes) ends at 40202, where this slice begins. Literal020 begins at 40226,
        /// where this one ends. Together the three cover 40182 to 40247 end to end, so moving any
        /// of their boundaries shifts text between neighbours.
        /// </summary>
        internal static string Literal007() {
            string result;
            result = TextEncoding.GetString(Blob, 40202, 24);
            return result;
        }

        internal static string Literal008() {
            string result;
            result = TextEncoding.GetString(Blob, 196672, 24);
            return result;
        }

        internal static string Literal009() {
            string result;
            result = TextEncoding.GetString(Blob, 216798, 20);
            return result;
        }

        internal static string Literal010() {
            string result;
            result = TextEncoding.GetString(Blob, 74356, 16);
            return result;
        }

        internal static string Literal011() {
            string result;
            result = TextEncoding.GetString(Blob, 122682, 14);
            return result;
        }

        internal static string Literal012() {
            string result;
            result = TextEncoding.GetString(Blob, 233512, 18);
            return result;
        }

        internal static string Literal013() {
            string result;
            result = TextEncoding.GetString(Blob, 64970, 8);
            return result;
        }

        internal static string Literal014() {
            string result;
            result = TextEncoding.GetString(Blob, 71440, 22);
            return result;
        }

        internal static string Literal015() {
            string result;
            result = TextEncoding.GetString(Blob, 76248, 20);
            return result;
        }

        internal static string Literal016() {
            string result;
            result = TextEncoding.GetString(Blob, 116376, 32);
            return result;
        }

        internal static string Literal017() {
            string result;
            result = TextEncoding.GetString(Blob, 229110, 14);
            return result;
        }

        internal static string Literal018() {
            string result;
            result = TextEncoding.GetString(Blob, 226510, 26);
            return result;
        }

        internal static string Literal019() {
            string result;
            result = TextEncoding.GetString(Blob, 41906, 22);
            return result;
        }

        /// <summary>
        /// Literal020 starts at 40226, the first byte after Literal007's slice (40202 + 24). It
        /// runs for 22 bytes to 40248.
        /// </summary>
        internal static string Literal020() {
            string result;
            result = TextEncoding.GetString(Blob, 40226, 22);
            return result;
        }

        /// <summary>
        /// Literal021 spans 39206 to 39239 (34 bytes). It fully contains Literal178's slice (39222,
        /// 10 bytes, ending at 39232). Literal178's text is therefore always part of this one, and
        /// changing bytes 39222 to 39231 alters both accessors.
        /// </summary>
        internal static string Literal021() {
            string result;
            result = TextEncoding.GetString(Blob, 39206, 34);
            return result;
        }

        internal static string Literal022() {
            string result;
            result = TextEncoding.GetString(Blob, 65644, 22);
            return result;
        }

        /// <summary>
        /// Literal023 covers 241012 to 241061. Literal123 starts at 241062 (241012 + 50), so the
        /// two slices sit end to end with no gap.
        /// </summary>
        internal static string Literal023() {
            string result;
            result = TextEncoding.GetString(Blob, 241012, 50);
            return result;
        }

        internal static string Literal024() {
            string result;
            result = TextEncoding.GetString(Blob, 134506, 36);
            return result;
        }

        /// <summary>
        /// Literal025 reads only 4 bytes, from 1124. Only the 2-byte slices of Literal272,
        /// Literal274 and Literal275 are shorter in this table.
        /// </summary>
        internal static string Literal025() {
            string result;
            result = TextEncoding.GetString(Blob, 1124, 4);
            return result;
        }

        internal static string Literal026() {
            string result;
            result = TextEncoding.GetString(Blob, 63490, 36);
            return result;
        }

        internal static string Literal027() {
            string result;
            result = TextEncoding.GetString(Blob, 242778, 44);
            return result;
        }

        /// <summary>
        /// Literal028 reads 82 bytes, from 237912 to 237993, which is longer than most slices here.
        /// No other accessor overlaps it; Literal257 ends at 237760, before it begins.
        /// </summary>
        internal static string Literal028() {
            string result;
            result = TextEncoding.GetString(Blob, 237912, 82);
            return result;
        }

        internal static string Literal029() {
            string result;
            result = TextEncoding.GetString(Blob, 99388, 70);
            return result;
        }

        /// <summary>
        /// Literal030 covers 205258 to 205301. Literal325 follows directly from 205302.
        /// </summary>
        internal static string Literal030() {
            string result;
            result = TextEncoding.GetString(Blob, 205258, 44);
            return result;
        }

        /// <summary>
        /// Literal031 decodes 104 bytes starting at 208908 and ending before 209012. Literal327
        /// ends at 208590 and Literal187 starts at 209068, so the range is used by this accessor
        /// alone.
        /// </summary>
        internal static string Literal031() {
            string result;
            result = TextEncoding.GetString(Blob, 208908, 104);
            return result;
        }

        internal static string Literal032() {
            string result;
            result = TextEncoding.GetString(Blob, 76328, 38);
            return result;
        }

        internal static string Literal033() {
            string result;
            result = TextEncoding.GetString(Blob, 211200, 14);
            return result;
        }

        /// <summary>
        /// Literal034 starts at 249090, the first byte after Literal057's slice (249034 + 56). The
        /// two sit end to end and cover 249034 to 249115.
        /// </summary>
        internal static string Literal034() {
            string result;
            result = TextEncoding.GetString(Blob, 249090, 26);
            return result;
        }

        internal static string Literal035() {
            string result;
            result = TextEncoding.GetString(Blob, 214036, 58);
            return result;
        }

        /// <summary>
        /// Literal036 covers 73910 to 73979. Literal117 begins at 73980, so the two slices join
        /// with no gap and together reach 74024.
        /// </summary>
        internal static string Literal036() {
            string result;
            result = TextEncoding.GetString(Blob, 73910, 70);
            return result;
        }

        /// <summary>
        /// Literal037 begins at 212558, where Literal193's slice (212516 + 42) ends. The pair
        /// covers 212516 to 212603 contiguously.
        /// </summary>
        internal static string Literal037() {
            string result;
            result = TextEncoding.GetString(Blob, 212558, 46);
            return result;
        }

        internal static string Literal038() {
            string result;
            result = TextEncoding.GetString(Blob, 152430, 30);
            return result;
        }

        /// <summary>
        /// Literal039 begins at 224100, exactly where Literal211 (224052, 48 bytes) ends.
        /// Literal122 then starts later, at 224328.
        /// </summary>
        internal static string Literal039() {
            string result;
            result = TextEncoding.GetString(Blob, 224100, 26);
            return result;
        }

        internal static string Literal040() {
            string result;
            result = TextEncoding.GetString(Blob, 1008, 30);
            return result;
        }

        internal static string Literal041() {
            string result;
            result = TextEncoding.GetString(Blob, 3334, 16);
            return result;
        }

        internal static string Literal042() {
            string result;
            result = TextEncoding.GetString(Blob, 86516, 12);
            return result;
        }

        internal static string Literal043() {
            string result;
            result = TextEncoding.GetString(Blob, 218316, 60);
            return result;
        }

        internal static string Literal044() {
            string result;
            result = TextEncoding.GetString(Blob, 223408, 44);
            return result;
        }

        internal static string Literal045() {
            string result;
            result = TextEncoding.GetString(Blob, 221484, 102);
            return result;
        }

        internal static string Literal046() {
            string result;
            result = TextEncoding.GetString(Blob, 231030, 44);
            return result;
        }

        internal static string Literal047() {
            string result;
            result = TextEncoding.GetString(Blob, 14216, 54);
            return result;
        }

        /// <summary>
        /// Literal048 reads 38 bytes from 244276 and ends at 244314. Literal049 ends at the same
        /// byte (244246 + 68), so Literal048's bytes are the last 38 of Literal049's 68. Editing
        /// those bytes changes both accessors.
        /// </summary>
        internal static string Literal048() {
            string result;
            result = TextEncoding.GetString(Blob, 244276, 38);
            return result;
        }

        /// <summary>
        /// Literal049 starts 30 bytes before Literal048 and ends at the same byte, 244314. Its text
        /// is those 30 leading bytes followed by Literal048's bytes, decoded together.
        /// </summary>
        internal static string Literal049() {
            string result;
            result = TextEncoding.GetString(Blob, 244246, 68);
            return result;
        }

        internal static string Literal050() {
            string result;
            result = TextEncoding.GetString(Blob, 241910, 58);
            return result;
        }

        /// <summary>
        /// Literal051 decodes 238 bytes, from 240338 up to 240576, which makes it one of the longer
        /// slices. It stays clear of Literal023, which starts at 241012.
        /// </summary>
        internal static string Literal051() {
            string result;
            result = TextEncoding.GetString(Blob, 240338, 238);
            return result;
        }

        internal static string Literal052() {
            string result;
            result = TextEncoding.GetString(Blob, 15666, 54);
            return result;
        }

        internal static string Literal053() {
            string result;
            result = TextEncoding.GetString(Blob, 106146, 30);
            return result;
        }

        /// <summary>
        /// Literal054 starts at 78676, where Literal204 (78662, 14 bytes) ends. The two slices
        /// together cover 78662 to 78717 without a gap.
        /// </summary>
        internal static string Literal054() {
            string result;
            result = TextEncoding.GetString(Blob, 78676, 42);
            return result;
        }

        internal static string Literal055() {
            string result;
            result = TextEncoding.GetString(Blob, 251918, 30);
            return result;
        }

        internal static string Literal056() {
            string result;
            result = TextEncoding.GetString(Blob, 81096, 34);
            return result;
        }

        internal static string Literal057() {
            string result;
            result = TextEncoding.GetString(Blob, 249034, 56);
            return result;
        }

        /// <summary>
        /// Literal058 starts at 760, two bytes after Literal060's slice ends (744 + 14 = 758). The
        /// two bytes 758 and 759 belong to neither accessor.
        /// </summary>
        internal static string Literal058() {
            string result;
            result = TextEncoding.GetString(Blob, 760, 38);
            return result;
        }

        internal static string Literal059() {
            string result;
            result = TextEncoding.GetString(Blob, 1698, 34);
            return result;
        }

        /// <summary>
        /// Literal060 reads 14 bytes from 744, which puts it among the lowest offsets in the table.
        /// Only Literal096 (72), Literal277 (112) and Literal243 (296) start earlier.
        /// </summary>
        internal static string Literal060() {
            string result;
            result = TextEncoding.GetString(Blob, 744, 14);
            return result;
        }

        internal static string Literal061() {
            string result;
            result = TextEncoding.GetString(Blob, 96712, 130);
            return result;
        }

        /// <summary>
        /// Literal062 covers 50376 to 50471. Literal354 starts at 50472, so the two slices join end
        /// to end.
        /// </summary>
        internal static string Literal062() {
            string result;
            result = TextEncoding.GetString(Blob, 50376, 96);
            return result;
        }

        internal static string Literal063() {
            string result;
            result = TextEncoding.GetString(Blob, 47990, 92);
            return result;
        }

        /// <summary>
        /// Literal064 reads 112 bytes from 5264 and ends at 5376. Literal273 begins at that byte
        /// and runs to 5398. Literal247 then starts at 5404, leaving bytes 5398 to 5403 unused by
        /// any accessor.
        /// </summary>
        internal static string Literal064() {
            string result;
            result = TextEncoding.GetString(Blob, 5264, 112);
            return result;
        }

        internal static string Literal065() {
            string result;
            result = TextEncoding.GetString(Blob, 57240, 26);
            return result;
        }

        internal static string Literal066() {
            string result;
            result = TextEncoding.GetString(Blob, 14660, 40);
            return result;
        }

        internal static string Literal067() {
            string result;
            result = TextEncoding.GetString(Blob, 219510, 42);
            return result;
        }

        internal static string Literal068() {
            string result;
            result = TextEncoding.GetString(Blob, 16440, 30);
            return result;
        }

        internal static string Literal069() {
            string result;
            result = TextEncoding.GetString(Blob, 19140, 36);
            return result;
        }

        internal static string Literal070() {
            string result;
            result = TextEncoding.GetString(Blob, 58256, 14);
            return result;
        }

        internal static string Literal071() {
            string result;
            result = TextEncoding.GetString(Blob, 58630, 20);
            return result;
        }

        /// <summary>
        /// Literal072 covers 22792 to 22919 (128 bytes). Two shorter slices lie inside it.
        /// Literal216 takes 22892 to 22897. Literal073 takes 22910 to 22919, the last 10 bytes, so
        /// both of their texts come from inside this one.
        /// </summary>
        internal static string Literal072() {
            string result;
            result = TextEncoding.GetString(Blob, 22792, 128);
            return result;
        }

        /// <summary>
        /// Literal073 ends at 22920, the same byte as Literal072. Its 10 bytes are therefore the
        /// tail of Literal072's slice, and changing them alters both results.
        /// </summary>
        internal static string Literal073() {
            string result;
            result = TextEncoding.GetString(Blob, 22910, 10);
            return result;
        }

        internal static string Literal074() {
            string result;
            result = TextEncoding.GetString(Blob, 212738, 44);
            return result;
        }

        internal static string Literal075() {
            string result;
            result = TextEncoding.GetString(Blob, 24248, 48);
            return result;
        }

        internal static string Literal076() {
            string result;
            result = TextEncoding.GetString(Blob, 210982, 30);
            return result;
        }

        internal static string Literal077() {
            string result;
            result = TextEncoding.GetString(Blob, 51226, 10);
            return result;
        }

        internal static string Literal078() {
            string result;
            result = TextEncoding.GetString(Blob, 216472, 60);
            return result;
        }

        internal static string Literal079() {
            string result;
            result = TextEncoding.GetString(Blob, 152236, 154);
            return result;
        }

        internal static string Literal080() {
            string result;
            result = TextEncoding.GetString(Blob, 29660, 38);
            return result;
        }

        internal static string Literal081() {
            string result;
            result = TextEncoding.GetString(Blob, 230246, 42);
            return result;
        }

        /// <summary>
        /// Literal082 spans 5540 to 5589. Literal206 (5564, 16 bytes) ends at 5580 and lies wholly
        /// inside it.
        /// </summary>
        internal static string Literal082() {
            string result;
            result = TextEncoding.GetString(Blob, 5540, 50);
            return result;
        }

        internal static string Literal083() {
            string result;
            result = TextEncoding.GetString(Blob, 31686, 64);
            return result;
        }

        internal static string Literal084() {
            string result;
            result = TextEncoding.GetString(Blob, 31844, 16);
            return result;
        }

        internal static string Literal085() {
            string result;
            result = TextEncoding.GetString(Blob, 108798, 24);
            return result;
        }

        internal static string Literal086() {
            string result;
            result = TextEncoding.GetString(Blob, 75620, 28);
            return result;
        }

        internal static string Literal087() {
            string result;
            result = TextEncoding.GetString(Blob, 74852, 26);
            return result;
        }

        internal static string Literal088() {
            string result;
            result = TextEncoding.GetString(Blob, 119760, 28);
            return result;
        }

        internal static string Literal089() {
            string result;
            result = TextEncoding.GetString(Blob, 86184, 22);
            return result;
        }

        internal static string Literal090() {
            string result;
            result = TextEncoding.GetString(Blob, 37764, 32);
            return result;
        }

        internal static string Literal091() {
            string result;
            result = TextEncoding.GetString(Blob, 35900, 34);
            return result;
        }

        internal static string Literal092() {
            string result;
            result = TextEncoding.GetString(Blob, 37050, 24);
            return result;
        }

        internal static string Literal093() {
            string result;
            result = TextEncoding.GetString(Blob, 123628, 26);
            return result;
        }

        internal static string Literal094() {
            string result;
            result = TextEncoding.GetString(Blob, 82520, 32);
            return result;
        }

        internal static string Literal095() {
            string result;
            result = TextEncoding.GetString(Blob, 112764, 10);
            return result;
        }

        /// <summary>
        /// Literal096 has the lowest start offset in the table, 72, and reads 14 bytes up to 86.
        /// Literal277 starts next, at 112.
        /// </summary>
        internal static string Literal096() {
            string result;
            result = TextEncoding.GetString(Blob, 72, 14);
            return result;
        }

        /// <summary>
        /// Literal097 begins at 58270, exactly where Literal070 (58256 + 14) ends. Together they
        /// cover 58256 to 58299.
        /// </summary>
        internal static string Literal097() {
            string result;
            result = TextEncoding.GetString(Blob, 58270, 30);
            return result;
        }

        internal static string Literal098() {
            string result;
            result = TextEncoding.GetString(Blob, 136032, 24);
            return result;
        }

        internal static string Literal099() {
            string result;
            result = TextEncoding.GetString(Blob, 42332, 8);
            return result;
        }

        internal static string Literal100() {
            string result;
            result = TextEncoding.GetString(Blob, 57080, 32);
            return result;
        }

        internal static string Literal101() {
            string result;
            result = TextEncoding.GetString(Blob, 60902, 46);
            return result;
        }

        internal static string Literal102() {
            string result;
            result = TextEncoding.GetString(Blob, 40490, 50);
            return result;
        }

        internal static string Literal103() {
            string result;
            result = TextEncoding.GetString(Blob, 86272, 46);
            return result;
        }

        internal static string Literal104() {
            string result;
            result = TextEncoding.GetString(Blob, 51568, 114);
            return result;
        }

        internal static string Literal105() {
            string result;
            result = TextEncoding.GetString(Blob, 48596, 84);
            return result;
        }

        /// <summary>
        /// Literal106 covers 56718 to 56859 (142 bytes). Literal349 begins at 56860, so the slices
        /// join end to end.
        /// </summary>
        internal static string Literal106() {
            string result;
            result = TextEncoding.GetString(Blob, 56718, 142);
            return result;
        }

        internal static string Literal107() {
            string result;
            result = TextEncoding.GetString(Blob, 100480, 20);
            return result;
        }

        internal static string Literal108() {
            string result;
            result = TextEncoding.GetString(Blob, 28212, 8);
            return result;
        }

        /// <summary>
        /// Literal109 starts at 153662. That is where Literal201 ends (153644 + 18), and Literal201
        /// in turn starts where Literal383 ends (153610 + 34). The three slices run end to end from
        /// 153610 to 153759, so moving one boundary moves bytes between neighbours.
        /// </summary>
        internal static string Literal109() {
            string result;
            result = TextEncoding.GetString(Blob, 153662, 98);
            return result;
        }

        internal static string Literal110() {
            string result;
            result = TextEncoding.GetString(Blob, 112180, 122);
            return result;
        }

        internal static string Literal111() {
            string result;
            result = TextEncoding.GetString(Blob, 124144, 20);
            return result;
        }

        internal static string Literal112() {
            string result;
            result = TextEncoding.GetString(Blob, 108362, 34);
            return result;
        }

        internal static string Literal113() {
            string result;
            result = TextEncoding.GetString(Blob, 107608, 54);
            return result;
        }

        internal static string Literal114() {
            string result;
            result = TextEncoding.GetString(Blob, 145174, 132);
            return result;
        }

        internal static string Literal115() {
            string result;
            result = TextEncoding.GetString(Blob, 115232, 34);
            return result;
        }

        internal static string Literal116() {
            string result;
            result = TextEncoding.GetString(Blob, 22444, 48);
            return result;
        }

        internal static string Literal117() {
            string result;
            result = TextEncoding.GetString(Blob, 73980, 44);
            return result;
        }

        internal static string Literal118() {
            string result;
            result = TextEncoding.GetString(Blob, 72446, 50);
            return result;
        }

        internal static string Literal119() {
            string result;
            result = TextEncoding.GetString(Blob, 234898, 42);
            return result;
        }

        internal static string Literal120() {
            string result;
            result = TextEncoding.GetString(Blob, 203492, 42);
            return result;
        }

        internal static string Literal121() {
            string result;
            result = TextEncoding.GetString(Blob, 131652, 28);
            return result;
        }

        internal static string Literal122() {
            string result;
            result = TextEncoding.GetString(Blob, 224328, 54);
            return result;
        }

        internal static string Literal123() {
            string result;
            result = TextEncoding.GetString(Blob, 241062, 28);
            return result;
        }

        internal static string Literal124() {
            string result;
            result = TextEncoding.GetString(Blob, 247462, 30);
            return result;
        }

        internal static string Literal125() {
            string result;
            result = TextEncoding.GetString(Blob, 162434, 60);
            return result;
        }

        internal static string Literal126() {
            string result;
            result = TextEncoding.GetString(Blob, 160668, 30);
            return result;
        }

        internal static string Literal127() {
            string result;
            result = TextEncoding.GetString(Blob, 166672, 48);
            return result;
        }

        internal static string Literal128() {
            string result;
            result = TextEncoding.GetString(Blob, 19968, 12);
            return result;
        }

        internal static string Literal129() {
            string result;
            result = TextEncoding.GetString(Blob, 81850, 86);
            return result;
        }

        internal static string Literal130() {
            string result;
            result = TextEncoding.GetString(Blob, 87042, 62);
            return result;
        }

        internal static string Literal131() {
            string result;
            result = TextEncoding.GetString(Blob, 85232, 20);
            return result;
        }

        internal static string Literal132() {
            string result;
            result = TextEncoding.GetString(Blob, 84568, 28);
            return result;
        }

        /// <summary>
        /// Literal133 (79156, 22 bytes) opens a run of short slices that all lie inside
        /// Literal286's range of 79082 to 80727. That run is Literal133 through Literal143,
        /// Literal145 through Literal148, Literal150 through Literal152, Literal287 through
        /// Literal293, Literal295 through Literal298, and Literal300 through Literal302. Any byte
        /// change in that range alters Literal286 as well.
        /// </summary>
        internal static string Literal133() {
            string result;
            result = TextEncoding.GetString(Blob, 79156, 22);
            return result;
        }

        internal static string Literal134() {
            string result;
            result = TextEncoding.GetString(Blob, 79186, 24);
            return result;
        }

        internal static string Literal135() {
            string result;
            result = TextEncoding.GetString(Blob, 79218, 28);
            return result;
        }

        internal static string Literal136() {
            string result;
            result = TextEncoding.GetString(Blob, 79254, 22);
            return result;
        }

        internal static string Literal137() {
            string result;
            result = TextEncoding.GetString(Blob, 79284, 28);
            return result;
        }

        internal static string Literal138() {
            string result;
            result = TextEncoding.GetString(Blob, 79318, 24);
            return result;
        }

        internal static string Literal139() {
            string result;
            result = TextEncoding.GetString(Blob, 79350, 24);
            return result;
        }

        internal static string Literal140() {
            string result;
            result = TextEncoding.GetString(Blob, 79382, 26);
            return result;
        }

        internal static string Literal141() {
            string result;
            result = TextEncoding.GetString(Blob, 79416, 30);
            return result;
        }

        internal static string Literal142() {
            string result;
            result = TextEncoding.GetString(Blob, 79454, 28);
            return result;
        }

        internal static string Literal143() {
            string result;
            result = TextEncoding.GetString(Blob, 79490, 24);
            return result;
        }

        /// <summary>
        /// Literal144 falls in the numbered run around Literal133 to Literal152, but its slice is
        /// elsewhere: 13928 to 13953. Literal294 ends at the same byte, 13954, and starts two bytes
        /// earlier.
        /// </summary>
        internal static string Literal144() {
            string result;
            result = TextEncoding.GetString(Blob, 13928, 26);
            return result;
        }

        internal static string Literal145() {
            string result;
            result = TextEncoding.GetString(Blob, 79556, 30);
            return result;
        }

        internal static string Literal146() {
            string result;
            result = TextEncoding.GetString(Blob, 79592, 32);
            return result;
        }

        internal static string Literal147() {
            string result;
            result = TextEncoding.GetString(Blob, 79632, 34);
            return result;
        }

        internal static string Literal148() {
            string result;
            result = TextEncoding.GetString(Blob, 79672, 36);
            return result;
        }

        /// <summary>
        /// Literal149, like Literal144, sits outside Literal286's range. It reads 32408 to 32439,
        /// and Literal299 covers the same bytes plus the two before them (32406, 34 bytes).
        /// </summary>
        internal static string Literal149() {
            string result;
            result = TextEncoding.GetString(Blob, 32408, 32);
            return result;
        }

        internal static string Literal150() {
            string result;
            result = TextEncoding.GetString(Blob, 79756, 34);
            return result;
        }

        internal static string Literal151() {
            string result;
            result = TextEncoding.GetString(Blob, 79798, 36);
            return result;
        }

        internal static string Literal152() {
            string result;
            result = TextEncoding.GetString(Blob, 79840, 50);
            return result;
        }

        /// <summary>
        /// Literal153 reads 29798 to 29847. Literal303 starts two bytes earlier at 29796 and ends
        /// at the same 29848, so Literal303's text decodes those two extra bytes ahead of these.
        /// </summary>
        internal static string Literal153() {
            string result;
            result = TextEncoding.GetString(Blob, 29798, 50);
            return result;
        }

        internal static string Literal154() {
            string result;
            result = TextEncoding.GetString(Blob, 92440, 20);
            return result;
        }

        internal static string Literal155() {
            string result;
            result = TextEncoding.GetString(Blob, 104584, 32);
            return result;
        }

        /// <summary>
        /// Literal156 covers 91460 to 91505. Literal306 (91458, 48 bytes) ends at the same byte
        /// 91506, so it includes all of this slice plus two bytes before it.
        /// </summary>
        internal static string Literal156() {
            string result;
            result = TextEncoding.GetString(Blob, 91460, 46);
            return result;
        }

        internal static string Literal157() {
            string result;
            result = TextEncoding.GetString(Blob, 138434, 30);
            return result;
        }

        internal static string Literal158() {
            string result;
            result = TextEncoding.GetString(Blob, 99688, 54);
            return result;
        }

        internal static string Literal159() {
            string result;
            result = TextEncoding.GetString(Blob, 87682, 30);
            return result;
        }

        internal static string Literal160() {
            string result;
            result = TextEncoding.GetString(Blob, 86928, 40);
            return result;
        }

        /// <summary>
        /// Literal161 and Literal162 share the start 85068. Literal161 reads 20 bytes and
        /// Literal162 reads 24, so Literal161's bytes are the first 20 of Literal162's. Literal311
        /// and Literal312 cover the same ends from two bytes earlier, at 85066.
        /// </summary>
        internal static string Literal161() {
            string result;
            result = TextEncoding.GetString(Blob, 85068, 20);
            return result;
        }

        /// <summary>
        /// Literal162 extends Literal161's slice by 4 bytes, ending at 85092 (85068 + 24).
        /// Literal312 ends at the same byte.
        /// </summary>
        internal static string Literal162() {
            string result;
            result = TextEncoding.GetString(Blob, 85068, 24);
            return result;
        }

        /// <summary>
        /// Literal163 and Literal164 share the start 83622, with lengths 20 and 24. The shorter
        /// slice is a prefix of the longer one. Literal313 and Literal314 repeat the same two ends
        /// from 83620.
        /// </summary>
        internal static string Literal163() {
            string result;
            result = TextEncoding.GetString(Blob, 83622, 20);
            return result;
        }

        /// <summary>
        /// Literal164 ends at 83646 (83622 + 24), four bytes past Literal163. Literal314 (83620, 26
        /// bytes) ends at the same byte.
        /// </summary>
        internal static string Literal164() {
            string result;
            result = TextEncoding.GetString(Blob, 83622, 24);
            return result;
        }

        internal static string Literal165() {
            string result;
            result = TextEncoding.GetString(Blob, 135730, 24);
            return result;
        }

        /// <summary>
        /// Literal166 covers 81760 to 81777. Literal316 (81758, 20 bytes) ends at that same 81778,
        /// so it contains this slice plus two bytes before it.
        /// </summary>
        internal static string Literal166() {
            string result;
            result = TextEncoding.GetString(Blob, 81760, 18);
            return result;
        }

        internal static string Literal167() {
            string result;
            result = TextEncoding.GetString(Blob, 120224, 32);
            return result;
        }

        internal static string Literal168() {
            string result;
            result = TextEncoding.GetString(Blob, 129110, 64);
            return result;
        }

        internal static string Literal169() {
            string result;
            result = TextEncoding.GetString(Blob, 120830, 36);
            return result;
        }

        internal static string Literal170() {
            string result;
            result = TextEncoding.GetString(Blob, 127032, 36);
            return result;
        }

        internal static string Literal171() {
            string result;
            result = TextEncoding.GetString(Blob, 170998, 134);
            return result;
        }

        /// <summary>
        /// Literal172 begins at 122478, where Literal330's 134-byte slice (122344 + 134) ends. The
        /// two cover 122344 to 122551 contiguously.
        /// </summary>
        internal static string Literal172() {
            string result;
            result = TextEncoding.GetString(Blob, 122478, 74);
            return result;
        }

        internal static string Literal173() {
            string result;
            result = TextEncoding.GetString(Blob, 172580, 30);
            return result;
        }

        internal static string Literal174() {
            string result;
            result = TextEncoding.GetString(Blob, 132778, 74);
            return result;
        }

        internal static string Literal175() {
            string result;
            result = TextEncoding.GetString(Blob, 194944, 48);
            return result;
        }

        internal static string Literal176() {
            string result;
            result = TextEncoding.GetString(Blob, 131422, 24);
            return result;
        }

        internal static string Literal177() {
            string result;
            result = TextEncoding.GetString(Blob, 134262, 28);
            return result;
        }

        /// <summary>
        /// Literal178 reads 10 bytes from 39222. That lies wholly inside Literal021's slice (39206
        /// to 39239), so its text is always part of Literal021's.
        /// </summary>
        internal static string Literal178() {
            string result;
            result = TextEncoding.GetString(Blob, 39222, 10);
            return result;
        }

        internal static string Literal179() {
            string result;
            result = TextEncoding.GetString(Blob, 138384, 18);
            return result;
        }

        internal static string Literal180() {
            string result;
            result = TextEncoding.GetString(Blob, 14612, 16);
            return result;
        }

        internal static string Literal181() {
            string result;
            result = TextEncoding.GetString(Blob, 35322, 20);
            return result;
        }

        internal static string Literal182() {
            string result;
            result = TextEncoding.GetString(Blob, 120574, 16);
            return result;
        }

        internal static string Literal183() {
            string result;
            result = TextEncoding.GetString(Blob, 135910, 26);
            return result;
        }

        internal static string Literal184() {
            string result;
            result = TextEncoding.GetString(Blob, 134782, 12);
            return result;
        }

        /// <summary>
        /// Literal185 starts at 211012, where Literal076 (210982 + 30) ends, and covers 38 bytes to
        /// 211050.
        /// </summary>
        internal static string Literal185() {
            string result;
            result = TextEncoding.GetString(Blob, 211012, 38);
            return result;
        }

        internal static string Literal186() {
            string result;
            result = TextEncoding.GetString(Blob, 146268, 52);
            return result;
        }

        internal static string Literal187() {
            string result;
            result = TextEncoding.GetString(Blob, 209068, 36);
            return result;
        }

        internal static string Literal188() {
            string result;
            result = TextEncoding.GetString(Blob, 143730, 40);
            return result;
        }

        internal static string Literal189() {
            string result;
            result = TextEncoding.GetString(Blob, 143030, 36);
            return result;
        }

        internal static string Literal190() {
            string result;
            result = TextEncoding.GetString(Blob, 142178, 46);
            return result;
        }

        internal static string Literal191() {
            string result;
            result = TextEncoding.GetString(Blob, 140966, 32);
            return result;
        }

        /// <summary>
        /// Literal192 begins at 139902, the first byte after Literal279's slice (139796 + 106). The
        /// two are adjacent.
        /// </summary>
        internal static string Literal192() {
            string result;
            result = TextEncoding.GetString(Blob, 139902, 38);
            return result;
        }

        internal static string Literal193() {
            string result;
            result = TextEncoding.GetString(Blob, 212516, 42);
            return result;
        }

        internal static string Literal194() {
            string result;
            result = TextEncoding.GetString(Blob, 848, 10);
            return result;
        }

        internal static string Literal195() {
            string result;
            result = TextEncoding.GetString(Blob, 92846, 12);
            return result;
        }

        internal static string Literal196() {
            string result;
            result = TextEncoding.GetString(Blob, 135514, 16);
            return result;
        }

        internal static string Literal197() {
            string result;
            result = TextEncoding.GetString(Blob, 158266, 22);
            return result;
        }

        internal static string Literal198() {
            string result;
            result = TextEncoding.GetString(Blob, 156690, 42);
            return result;
        }

        /// <summary>
        /// Literal199 begins at 62150, where Literal363 (62134, 16 bytes) ends. Together they run
        /// from 62134 to 62157.
        /// </summary>
        internal static string Literal199() {
            string result;
            result = TextEncoding.GetString(Blob, 62150, 8);
            return result;
        }

        internal static string Literal200() {
            string result;
            result = TextEncoding.GetString(Blob, 155014, 44);
            return result;
        }

        /// <summary>
        /// Literal201 is the middle link of three adjacent slices: Literal383 ends at 153644, this
        /// one runs to 153662, and Literal109 starts there.
        /// </summary>
        internal static string Literal201() {
            string result;
            result = TextEncoding.GetString(Blob, 153644, 18);
            return result;
        }

        internal static string Literal202() {
            string result;
            result = TextEncoding.GetString(Blob, 153318, 42);
            return result;
        }

        internal static string Literal203() {
            string result;
            result = TextEncoding.GetString(Blob, 215996, 38);
            return result;
        }

        /// <summary>
        /// Literal204 reads 78662 to 78675 and is followed immediately by Literal054's slice, which
        /// starts at 78676.
        /// </summary>
        internal static string Literal204() {
            string result;
            result = TextEncoding.GetString(Blob, 78662, 14);
            return result;
        }

        internal static string Literal205() {
            string result;
            result = TextEncoding.GetString(Blob, 159672, 26);
            return result;
        }

        internal static string Literal206() {
            string result;
            result = TextEncoding.GetString(Blob, 5564, 16);
            return result;
        }

        internal static string Literal207() {
            string result;
            result = TextEncoding.GetString(Blob, 235986, 18);
            return result;
        }

        /// <summary>
        /// Literal208 and Literal279 both start at 139796. Literal208 reads only 18 bytes, so its
        /// text comes from the first 18 of Literal279's 106.
        /// </summary>
        internal static string Literal208() {
            string result;
            result = TextEncoding.GetString(Blob, 139796, 18);
            return result;
        }

        internal static string Literal209() {
            string result;
            result = TextEncoding.GetString(Blob, 161282, 22);
            return result;
        }

        internal static string Literal210() {
            string result;
            result = TextEncoding.GetString(Blob, 109560, 28);
            return result;
        }

        /// <summary>
        /// Literal211 covers 224052 to 224099. Literal039 starts right after, at 224100.
        /// </summary>
        internal static string Literal211() {
            string result;
            result = TextEncoding.GetString(Blob, 224052, 48);
            return result;
        }

        internal static string Literal212() {
            string result;
            result = TextEncoding.GetString(Blob, 112462, 40);
            return result;
        }

        internal static string Literal213() {
            string result;
            result = TextEncoding.GetString(Blob, 228112, 36);
            return result;
        }

        /// <summary>
        /// Literal214 starts at 22492, where Literal116 (22444 + 48) ends. The pair spans 22444 to
        /// 22535 without a gap.
        /// </summary>
        internal static string Literal214() {
            string result;
            result = TextEncoding.GetString(Blob, 22492, 44);
            return result;
        }

        internal static string Literal215() {
            string result;
            result = TextEncoding.GetString(Blob, 164916, 30);
            return result;
        }

        /// <summary>
        /// Literal216 reads 6 bytes from 22892. This range lies inside Literal072's slice (22792 to
        /// 22919).
        /// </summary>
        internal static string Literal216() {
            string result;
            result = TextEncoding.GetString(Blob, 22892, 6);
            return result;
        }

        /// <summary>
        /// Literal217 reads 4 bytes from 3196, inside Literal324's slice (3172, 48 bytes, ending at
        /// 3220).
        /// </summary>
        internal static string Literal217() {
            string result;
            result = TextEncoding.GetString(Blob, 3196, 4);
            return result;
        }

        internal static string Literal218() {
            string result;
            result = TextEncoding.GetString(Blob, 167656, 38);
            return result;
        }

        internal static string Literal219() {
            string result;
            result = TextEncoding.GetString(Blob, 24686, 34);
            return result;
        }

        /// <summary>
        /// Literal220 ends at 40202, where Literal007 begins. It is the first of three end-to-end
        /// slices that run through Literal020.
        /// </summary>
        internal static string Literal220() {
            string result;
            result = TextEncoding.GetString(Blob, 40182, 20);
            return result;
        }

        /// <summary>
        /// Literal221 and Literal222 share the start 202512. Literal221 reads 30 bytes and
        /// Literal222 reads 54, so the first 30 bytes feed both accessors.
        /// </summary>
        internal static string Literal221() {
            string result;
            result = TextEncoding.GetString(Blob, 202512, 30);
            return result;
        }

        /// <summary>
        /// Literal222 reaches 202566 (202512 + 54), 24 bytes past the end of Literal221's slice.
        /// </summary>
        internal static string Literal222() {
            string result;
            result = TextEncoding.GetString(Blob, 202512, 54);
            return result;
        }

        internal static string Literal223() {
            string result;
            result = TextEncoding.GetString(Blob, 200920, 36);
            return result;
        }

        internal static string Literal224() {
            string result;
            result = TextEncoding.GetString(Blob, 199772, 42);
            return result;
        }

        internal static string Literal225() {
            string result;
            result = TextEncoding.GetString(Blob, 198174, 30);
            return result;
        }

        internal static string Literal226() {
            string result;
            result = TextEncoding.GetString(Blob, 196924, 22);
            return result;
        }

        internal static string Literal227() {
            string result;
            result = TextEncoding.GetString(Blob, 196420, 30);
            return result;
        }

        internal static string Literal228() {
            string result;
            result = TextEncoding.GetString(Blob, 239166, 20);
            return result;
        }

        internal static string Literal229() {
            string result;
            result = TextEncoding.GetString(Blob, 31382, 24);
            return result;
        }

        internal static string Literal230() {
            string result;
            result = TextEncoding.GetString(Blob, 90496, 26);
            return result;
        }

        internal static string Literal231() {
            string result;
            result = TextEncoding.GetString(Blob, 175158, 36);
            return result;
        }

        internal static string Literal232() {
            string result;
            result = TextEncoding.GetString(Blob, 173250, 24);
            return result;
        }

        internal static string Literal233() {
            string result;
            result = TextEncoding.GetString(Blob, 235370, 26);
            return result;
        }

        internal static string Literal234() {
            string result;
            result = TextEncoding.GetString(Blob, 234068, 30);
            return result;
        }

        internal static string Literal235() {
            string result;
            result = TextEncoding.GetString(Blob, 233562, 34);
            return result;
        }

        internal static string Literal236() {
            string result;
            result = TextEncoding.GetString(Blob, 206636, 124);
            return result;
        }

        internal static string Literal237() {
            string result;
            result = TextEncoding.GetString(Blob, 217808, 22);
            return result;
        }

        internal static string Literal238() {
            string result;
            result = TextEncoding.GetString(Blob, 217376, 30);
            return result;
        }

        internal static string Literal239() {
            string result;
            result = TextEncoding.GetString(Blob, 216548, 24);
            return result;
        }

        internal static string Literal240() {
            string result;
            result = TextEncoding.GetString(Blob, 215884, 18);
            return result;
        }

        internal static string Literal241() {
            string result;
            result = TextEncoding.GetString(Blob, 215270, 28);
            return result;
        }

        internal static string Literal242() {
            string result;
            result = TextEncoding.GetString(Blob, 91048, 10);
            return result;
        }

        internal static string Literal243() {
            string result;
            result = TextEncoding.GetString(Blob, 296, 4);
            return result;
        }

        internal static string Literal244() {
            string result;
            result = TextEncoding.GetString(Blob, 213976, 48);
            return result;
        }

        /// <summary>
        /// Literal245 covers 212720 to 212737. Literal074 starts at 212738, so the two slices meet
        /// with no gap.
        /// </summary>
        internal static string Literal245() {
            string result;
            result = TextEncoding.GetString(Blob, 212720, 18);
            return result;
        }

        internal static string Literal246() {
            string result;
            result = TextEncoding.GetString(Blob, 2438, 8);
            return result;
        }

        internal static string Literal247() {
            string result;
            result = TextEncoding.GetString(Blob, 5404, 16);
            return result;
        }

        internal static string Literal248() {
            string result;
            result = TextEncoding.GetString(Blob, 211350, 14);
            return result;
        }

        internal static string Literal249() {
            string result;
            result = TextEncoding.GetString(Blob, 5620, 12);
            return result;
        }

        internal static string Literal250() {
            string result;
            result = TextEncoding.GetString(Blob, 218666, 34);
            return result;
        }

        internal static string Literal251() {
            string result;
            result = TextEncoding.GetString(Blob, 219248, 22);
            return result;
        }

        /// <summary>
        /// Literal252 reads 13774 to 13795. Literal253 ends at the same 13796 but starts six bytes
        /// earlier at 13768, so it covers this slice plus six leading bytes.
        /// </summary>
        internal static string Literal252() {
            string result;
            result = TextEncoding.GetString(Blob, 13774, 22);
            return result;
        }

        /// <summary>
        /// Literal253 spans 13768 to 13795 (28 bytes) and wholly contains Literal252's slice.
        /// </summary>
        internal static string Literal253() {
            string result;
            result = TextEncoding.GetString(Blob, 13768, 28);
            return result;
        }

        internal static string Literal254() {
            string result;
            result = TextEncoding.GetString(Blob, 18078, 68);
            return result;
        }

        internal static string Literal255() {
            string result;
            result = TextEncoding.GetString(Blob, 222028, 46);
            return result;
        }

        internal static string Literal256() {
            string result;
            result = TextEncoding.GetString(Blob, 225438, 40);
            return result;
        }

        internal static string Literal257() {
            string result;
            result = TextEncoding.GetString(Blob, 237738, 22);
            return result;
        }

        internal static string Literal258() {
            string result;
            result = TextEncoding.GetString(Blob, 9674, 76);
            return result;
        }

        internal static string Literal259() {
            string result;
            result = TextEncoding.GetString(Blob, 7702, 78);
            return result;
        }

        internal static string Literal260() {
            string result;
            result = TextEncoding.GetString(Blob, 2802, 12);
            return result;
        }

        internal static string Literal261() {
            string result;
            result = TextEncoding.GetString(Blob, 125894, 154);
            return result;
        }

        /// <summary>
        /// Literal262 decodes 236 bytes from 26428 and ends at 26664. Literal345 begins at that
        /// byte and runs to 26696.
        /// </summary>
        internal static string Literal262() {
            string result;
            result = TextEncoding.GetString(Blob, 26428, 236);
            return result;
        }

        internal static string Literal263() {
            string result;
            result = TextEncoding.GetString(Blob, 17866, 84);
            return result;
        }

        internal static string Literal264() {
            string result;
            result = TextEncoding.GetString(Blob, 236648, 14);
            return result;
        }

        internal static string Literal265() {
            string result;
            result = TextEncoding.GetString(Blob, 165186, 18);
            return result;
        }

        internal static string Literal266() {
            string result;
            result = TextEncoding.GetString(Blob, 82612, 26);
            return result;
        }

        internal static string Literal267() {
            string result;
            result = TextEncoding.GetString(Blob, 239692, 38);
            return result;
        }

        internal static string Literal268() {
            string result;
            result = TextEncoding.GetString(Blob, 241328, 22);
            return result;
        }

        internal static string Literal269() {
            string result;
            result = TextEncoding.GetString(Blob, 134878, 100);
            return result;
        }

        internal static string Literal270() {
            string result;
            result = TextEncoding.GetString(Blob, 2736, 4);
            return result;
        }

        internal static string Literal271() {
            string result;
            result = TextEncoding.GetString(Blob, 2708, 4);
            return result;
        }

        /// <summary>
        /// Literal272 reads only 2 bytes, 1624 and 1625. Literal274 reads the next two, 1626 and
        /// 1627, so the two slices sit side by side. Literal275 (4356) is the only other 2-byte
        /// slice.
        /// </summary>
        internal static string Literal272() {
            string result;
            result = TextEncoding.GetString(Blob, 1624, 2);
            return result;
        }

        internal static string Literal273() {
            string result;
            result = TextEncoding.GetString(Blob, 5376, 22);
            return result;
        }

        /// <summary>
        /// Literal274 starts at 1626, where Literal272 ends.
        /// </summary>
        internal static string Literal274() {
            string result;
            result = TextEncoding.GetString(Blob, 1626, 2);
            return result;
        }

        /// <summary>
        /// Literal275 is a 2-byte slice at 4356 that no other accessor overlaps.
        /// </summary>
        internal static string Literal275() {
            string result;
            result = TextEncoding.GetString(Blob, 4356, 2);
            return result;
        }

        internal static string Literal276() {
            string result;
            result = TextEncoding.GetString(Blob, 4092, 126);
            return result;
        }

        /// <summary>
        /// Literal277 starts at 112, second lowest in the table after Literal096 at 72, and reads
        /// 42 bytes.
        /// </summary>
        internal static string Literal277() {
            string result;
            result = TextEncoding.GetString(Blob, 112, 42);
            return result;
        }

        internal static string Literal278() {
            string result;
            result = TextEncoding.GetString(Blob, 95202, 34);
            return result;
        }

        /// <summary>
        /// Literal279 spans 139796 to 139901. Literal208 shares its start and covers only the first
        /// 18 bytes. Literal192 starts right after its end.
        /// </summary>
        internal static string Literal279() {
            string result;
            result = TextEncoding.GetString(Blob, 139796, 106);
            return result;
        }

        internal static string Literal280() {
            string result;
            result = TextEncoding.GetString(Blob, 10994, 46);
            return result;
        }

        internal static string Literal281() {
            string result;
            result = TextEncoding.GetString(Blob, 63996, 90);
            return result;
        }

        internal static string Literal282() {
            string result;
            result = TextEncoding.GetString(Blob, 12754, 70);
            return result;
        }

        internal static string Literal283() {
            string result;
            result = TextEncoding.GetString(Blob, 1364, 8);
            return result;
        }

        internal static string Literal284() {
            string result;
            result = TextEncoding.GetString(Blob, 70232, 44);
            return result;
        }

        /// <summary>
        /// Literal285 reads 252 bytes from 77294 up to 77546, one of the longer slices here.
        /// </summary>
        internal static string Literal285() {
            string result;
            result = TextEncoding.GetString(Blob, 77294, 252);
            return result;
        }

        /// <summary>
        /// Literal286 reads 1646 bytes, from 79082 to 80727. That is the second longest slice in
        /// the table, after Literal304's 2222 bytes. Its range holds the slices of Literal133
        /// through Literal152 and Literal287 through Literal302, except Literal144, Literal149,
        /// Literal294 and Literal299, which point below 33000. Changing Blob anywhere in this range
        /// alters Literal286's text and possibly one of the short ones.
        /// </summary>
        internal static string Literal286() {
            string result;
            result = TextEncoding.GetString(Blob, 79082, 1646);
            return result;
        }

        /// <summary>
        /// Literal287 (79968, 24 bytes) lies inside Literal286's slice. It is the first of the
        /// Literal287 to Literal302 group that also does.
        /// </summary>
        internal static string Literal287() {
            string result;
            result = TextEncoding.GetString(Blob, 79968, 24);
            return result;
        }

        internal static string Literal288() {
            string result;
            result = TextEncoding.GetString(Blob, 80026, 30);
            return result;
        }

        internal static string Literal289() {
            string result;
            result = TextEncoding.GetString(Blob, 80088, 30);
            return result;
        }

        internal static string Literal290() {
            string result;
            result = TextEncoding.GetString(Blob, 80152, 26);
            return result;
        }

        internal static string Literal291() {
            string result;
            result = TextEncoding.GetString(Blob, 80212, 32);
            return result;
        }

        internal static string Literal292() {
            string result;
            result = TextEncoding.GetString(Blob, 80248, 30);
            return result;
        }

        internal static string Literal293() {
            string result;
            result = TextEncoding.GetString(Blob, 80282, 26);
            return result;
        }

        /// <summary>
        /// Literal294 covers 13926 to 13953, two bytes ahead of Literal144 (13928 to 13953) and
        /// ending at the same byte.
        /// </summary>
        internal static string Literal294() {
            string result;
            result = TextEncoding.GetString(Blob, 13926, 28);
            return result;
        }

        internal static string Literal295() {
            string result;
            result = TextEncoding.GetString(Blob, 80344, 32);
            return result;
        }

        internal static string Literal296() {
            string result;
            result = TextEncoding.GetString(Blob, 80380, 34);
            return result;
        }

        internal static string Literal297() {
            string result;
            result = TextEncoding.GetString(Blob, 80418, 36);
            return result;
        }

        internal static string Literal298() {
            string result;
            result = TextEncoding.GetString(Blob, 80458, 38);
            return result;
        }

        /// <summary>
        /// Literal299 covers 32406 to 32439 and wholly contains Literal149's slice, which starts
        /// two bytes later.
        /// </summary>
        internal static string Literal299() {
            string result;
            result = TextEncoding.GetString(Blob, 32406, 34);
            return result;
        }

        internal static string Literal300() {
            string result;
            result = TextEncoding.GetString(Blob, 80536, 36);
            return result;
        }

        internal static string Literal301() {
            string result;
            result = TextEncoding.GetString(Blob, 80576, 38);
            return result;
        }

        internal static string Literal302() {
            string result;
            result = TextEncoding.GetString(Blob, 80618, 52);
            return result;
        }

        /// <summary>
        /// Literal303 spans 29796 to 29847, which is Literal153's range plus the two bytes before
        /// it.
        /// </summary>
        internal static string Literal303() {
            string result;
            result = TextEncoding.GetString(Blob, 29796, 52);
            return result;
        }

        /// <summary>
        /// Literal304 is the longest slice in the table, 2222 bytes from 168062 to 170283.
        /// Literal315 (170232, 26 bytes) lies inside it, so that accessor's text is part of this
        /// one.
        /// </summary>
        internal static string Literal304() {
            string result;
            result = TextEncoding.GetString(Blob, 168062, 2222);
            return result;
        }

        internal static string Literal305() {
            string result;
            result = TextEncoding.GetString(Blob, 141142, 34);
            return result;
        }

        /// <summary>
        /// Literal306 through Literal316 repeat the slices of Literal156 through Literal166,
        /// shifted two bytes earlier in start and two bytes longer. For example, Literal306 covers
        /// 91458 to 91505 where Literal156 covers 91460 to 91505. Each pair ends on the same byte.
        /// </summary>
        internal static string Literal306() {
            string result;
            result = TextEncoding.GetString(Blob, 91458, 48);
            return result;
        }

        internal static string Literal307() {
            string result;
            result = TextEncoding.GetString(Blob, 138432, 32);
            return result;
        }

        /// <summary>
        /// Literal308 begins at 137444, exactly where Literal340 (137412 + 32) ends. Together they
        /// run to 137500.
        /// </summary>
        internal static string Literal308() {
            string result;
            result = TextEncoding.GetString(Blob, 137444, 56);
            return result;
        }

        internal static string Literal309() {
            string result;
            result = TextEncoding.GetString(Blob, 87680, 32);
            return result;
        }

        internal static string Literal310() {
            string result;
            result = TextEncoding.GetString(Blob, 86926, 42);
            return result;
        }

        /// <summary>
        /// Literal311 (85066, 22 bytes) and Literal312 (85066, 26 bytes) share a start. Each ends
        /// on the same byte as Literal161 and Literal162 respectively.
        /// </summary>
        internal static string Literal311() {
            string result;
            result = TextEncoding.GetString(Blob, 85066, 22);
            return result;
        }

        internal static string Literal312() {
            string result;
            result = TextEncoding.GetString(Blob, 85066, 26);
            return result;
        }

        /// <summary>
        /// Literal313 and Literal314 both start at 83620 and end at 83642 and 83646. These match
        /// the ends of Literal163 and Literal164.
        /// </summary>
        internal static string Literal313() {
            string result;
            result = TextEncoding.GetString(Blob, 83620, 22);
            return result;
        }

        internal static string Literal314() {
            string result;
            result = TextEncoding.GetString(Blob, 83620, 26);
            return result;
        }

        internal static string Literal315() {
            string result;
            result = TextEncoding.GetString(Blob, 170232, 26);
            return result;
        }

        /// <summary>
        /// Literal316 covers 81758 to 81777 and contains Literal166's slice, which begins two bytes
        /// later.
        /// </summary>
        internal static string Literal316() {
            string result;
            result = TextEncoding.GetString(Blob, 81758, 20);
            return result;
        }

        /// <summary>
        /// Literal317 reads 336 bytes from 159288 to 159623. It begins where Literal356 (159226 +
        /// 62) ends. Its range holds the slices of Literal318 through Literal321, so those four
        /// texts are each parts of this one.
        /// </summary>
        internal static string Literal317() {
            string result;
            result = TextEncoding.GetString(Blob, 159288, 336);
            return result;
        }

        /// <summary>
        /// Literal318 reads 159530 to 159547, inside Literal317. Literal319 (159552), Literal320
        /// (159578) and Literal321 (159600) follow with small gaps, and all stay within
        /// Literal317's end at 159624.
        /// </summary>
        internal static string Literal318() {
            string result;
            result = TextEncoding.GetString(Blob, 159530, 18);
            return result;
        }

        internal static string Literal319() {
            string result;
            result = TextEncoding.GetString(Blob, 159552, 22);
            return result;
        }

        internal static string Literal320() {
            string result;
            result = TextEncoding.GetString(Blob, 159578, 18);
            return result;
        }

        internal static string Literal321() {
            string result;
            result = TextEncoding.GetString(Blob, 159600, 22);
            return result;
        }

        internal static string Literal322() {
            string result;
            result = TextEncoding.GetString(Blob, 54824, 32);
            return result;
        }

        internal static string Literal323() {
            string result;
            result = TextEncoding.GetString(Blob, 1518, 36);
            return result;
        }

        internal static string Literal324() {
            string result;
            result = TextEncoding.GetString(Blob, 3172, 48);
            return result;
        }

        /// <summary>
        /// Literal325 starts at 205302, the byte after Literal030's slice (205258 + 44), and reads
        /// 32 bytes.
        /// </summary>
        internal static string Literal325() {
            string result;
            result = TextEncoding.GetString(Blob, 205302, 32);
            return result;
        }

        internal static string Literal326() {
            string result;
            result = TextEncoding.GetString(Blob, 207816, 34);
            return result;
        }

        internal static string Literal327() {
            string result;
            result = TextEncoding.GetString(Blob, 208560, 30);
            return result;
        }

        internal static string Literal328() {
            string result;
            result = TextEncoding.GetString(Blob, 210518, 28);
            return result;
        }

        internal static string Literal329() {
            string result;
            result = TextEncoding.GetString(Blob, 126660, 148);
            return result;
        }

        /// <summary>
        /// Literal330 reads 134 bytes and ends at 122478, where Literal172's slice begins.
        /// </summary>
        internal static string Literal330() {
            string result;
            result = TextEncoding.GetString(Blob, 122344, 134);
            return result;
        }

        internal static string Literal331() {
            string result;
            result = TextEncoding.GetString(Blob, 65404, 36);
            return result;
        }

        internal static string Literal332() {
            string result;
            result = TextEncoding.GetString(Blob, 13470, 58);
            return result;
        }

        /// <summary>
        /// Literal333 decodes 482 bytes, from 28560 up to 29042. No other slice here falls inside
        /// that span.
        /// </summary>
        internal static string Literal333() {
            string result;
            result = TextEncoding.GetString(Blob, 28560, 482);
            return result;
        }

        /// <summary>
        /// Literal334 starts at 67140, where Literal368 (67114 + 26) ends. The pair covers 67114 to
        /// 67179.
        /// </summary>
        internal static string Literal334() {
            string result;
            result = TextEncoding.GetString(Blob, 67140, 40);
            return result;
        }

        /// <summary>
        /// Literal335 reads 688 bytes from 51710 and ends before 52398. It is the third longest
        /// slice after Literal304 and Literal286.
        /// </summary>
        internal static string Literal335() {
            string result;
            result = TextEncoding.GetString(Blob, 51710, 688);
            return result;
        }

        internal static string Literal336() {
            string result;
            result = TextEncoding.GetString(Blob, 250722, 26);
            return result;
        }

        internal static string Literal337() {
            string result;
            result = TextEncoding.GetString(Blob, 251272, 26);
            return result;
        }

        internal static string Literal338() {
            string result;
            result = TextEncoding.GetString(Blob, 220184, 14);
            return result;
        }

        /// <summary>
        /// Literal339 spans 21898 to 21965 (68 bytes). Literal373 (21948, 18 bytes) ends on the
        /// same byte 21966, so it is this slice's final 18 bytes.
        /// </summary>
        internal static string Literal339() {
            string result;
            result = TextEncoding.GetString(Blob, 21898, 68);
            return result;
        }

        /// <summary>
        /// Literal340 covers 137412 to 137443 and is followed at once by Literal308's slice.
        /// </summary>
        internal static string Literal340() {
            string result;
            result = TextEncoding.GetString(Blob, 137412, 32);
            return result;
        }

        internal static string Literal341() {
            string result;
            result = TextEncoding.GetString(Blob, 82886, 108);
            return result;
        }

        internal static string Literal342() {
            string result;
            result = TextEncoding.GetString(Blob, 33264, 28);
            return result;
        }

        internal static string Literal343() {
            string result;
            result = TextEncoding.GetString(Blob, 32594, 50);
            return result;
        }

        internal static string Literal344() {
            string result;
            result = TextEncoding.GetString(Blob, 89286, 172);
            return result;
        }

        /// <summary>
        /// Literal345 starts at 26664, directly after Literal262's 236-byte slice.
        /// </summary>
        internal static string Literal345() {
            string result;
            result = TextEncoding.GetString(Blob, 26664, 32);
            return result;
        }

        internal static string Literal346() {
            string result;
            result = TextEncoding.GetString(Blob, 150534, 166);
            return result;
        }

        /// <summary>
        /// Literal347 reads 251962 to 251981. That is the highest end in the table, and it sets the
        /// minimum length Blob needs.
        /// </summary>
        internal static string Literal347() {
            string result;
            result = TextEncoding.GetString(Blob, 251962, 20);
            return result;
        }

        internal static string Literal348() {
            string result;
            result = TextEncoding.GetString(Blob, 121572, 26);
            return result;
        }

        /// <summary>
        /// Literal349 begins at 56860, where Literal106's slice ends.
        /// </summary>
        internal static string Literal349() {
            string result;
            result = TextEncoding.GetString(Blob, 56860, 42);
            return result;
        }

        internal static string Literal350() {
            string result;
            result = TextEncoding.GetString(Blob, 120296, 40);
            return result;
        }

        internal static string Literal351() {
            string result;
            result = TextEncoding.GetString(Blob, 41508, 52);
            return result;
        }

        internal static string Literal352() {
            string result;
            result = TextEncoding.GetString(Blob, 44184, 36);
            return result;
        }

        internal static string Literal353() {
            string result;
            result = TextEncoding.GetString(Blob, 43372, 60);
            return result;
        }

        /// <summary>
        /// Literal354 starts at 50472, right after Literal062 (50376 + 96), and reads 12 bytes.
        /// </summary>
        internal static string Literal354() {
            string result;
            result = TextEncoding.GetString(Blob, 50472, 12);
            return result;
        }

        internal static string Literal355() {
            string result;
            result = TextEncoding.GetString(Blob, 46296, 8);
            return result;
        }

        /// <summary>
        /// Literal356 ends at 159288, where Literal317's long slice begins.
        /// </summary>
        internal static string Literal356() {
            string result;
            result = TextEncoding.GetString(Blob, 159226, 62);
            return result;
        }

        internal static string Literal357() {
            string result;
            result = TextEncoding.GetString(Blob, 235690, 44);
            return result;
        }

        internal static string Literal358() {
            string result;
            result = TextEncoding.GetString(Blob, 49570, 62);
            return result;
        }

        internal static string Literal359() {
            string result;
            result = TextEncoding.GetString(Blob, 60390, 68);
            return result;
        }

        internal static string Literal360() {
            string result;
            result = TextEncoding.GetString(Blob, 55540, 46);
            return result;
        }

        internal static string Literal361() {
            string result;
            result = TextEncoding.GetString(Blob, 112956, 94);
            return result;
        }

        internal static string Literal362() {
            string result;
            result = TextEncoding.GetString(Blob, 58492, 80);
            return result;
        }

        /// <summary>
        /// Literal363 covers 62134 to 62149 and is followed immediately by Literal199 at 62150.
        /// </summary>
        internal static string Literal363() {
            string result;
            result = TextEncoding.GetString(Blob, 62134, 16);
            return result;
        }

        internal static string Literal364() {
            string result;
            result = TextEncoding.GetString(Blob, 116512, 32);
            return result;
        }

        /// <summary>
        /// Literal365 reads 2650 to 2667. Literal367 ends at the same 2668 but starts four bytes
        /// earlier, at 2646.
        /// </summary>
        internal static string Literal365() {
            string result;
            result = TextEncoding.GetString(Blob, 2650, 18);
            return result;
        }

        internal static string Literal366() {
            string result;
            result = TextEncoding.GetString(Blob, 68754, 24);
            return result;
        }

        /// <summary>
        /// Literal367 spans 2646 to 2667 and contains all of Literal365's slice plus four bytes
        /// before it.
        /// </summary>
        internal static string Literal367() {
            string result;
            result = TextEncoding.GetString(Blob, 2646, 22);
            return result;
        }

        /// <summary>
        /// Literal368 ends at 67140, where Literal334 begins.
        /// </summary>
        internal static string Literal368() {
            string result;
            result = TextEncoding.GetString(Blob, 67114, 26);
            return result;
        }

        internal static string Literal369() {
            string result;
            result = TextEncoding.GetString(Blob, 67820, 28);
            return result;
        }

        internal static string Literal370() {
            string result;
            result = TextEncoding.GetString(Blob, 72974, 140);
            return result;
        }

        internal static string Literal371() {
            string result;
            result = TextEncoding.GetString(Blob, 131204, 30);
            return result;
        }

        internal static string Literal372() {
            string result;
            result = TextEncoding.GetString(Blob, 68024, 14);
            return result;
        }

        /// <summary>
        /// Literal373 reads 21948 to 21965, the last 18 bytes of Literal339's slice.
        /// </summary>
        internal static string Literal373() {
            string result;
            result = TextEncoding.GetString(Blob, 21948, 18);
            return result;
        }

        internal static string Literal374() {
            string result;
            result = TextEncoding.GetString(Blob, 132100, 18);
            return result;
        }

        internal static string Literal375() {
            string result;
            result = TextEncoding.GetString(Blob, 134412, 78);
            return result;
        }

        internal static string Literal376() {
            string result;
            result = TextEncoding.GetString(Blob, 16046, 26);
            return result;
        }

        /// <summary>
        /// Literal377 ends at 79014, 68 bytes before Literal286's slice begins at 79082, so it
        /// shares no bytes with that group.
        /// </summary>
        internal static string Literal377() {
            string result;
            result = TextEncoding.GetString(Blob, 78996, 18);
            return result;
        }

        internal static string Literal378() {
            string result;
            result = TextEncoding.GetString(Blob, 138136, 34);
            return result;
        }

        internal static string Literal379() {
            string result;
            result = TextEncoding.GetString(Blob, 103704, 36);
            return result;
        }

        internal static string Literal380() {
            string result;
            result = TextEncoding.GetString(Blob, 101148, 34);
            return result;
        }

        internal static string Literal381() {
            string result;
            result = TextEncoding.GetString(Blob, 97222, 34);
            return result;
        }

        internal static string Literal382() {
            string result;
            result = TextEncoding.GetString(Blob, 99014, 46);
            return result;
        }

        /// <summary>
        /// Literal383 covers 153610 to 153643 and starts the end-to-end chain that continues
        /// through Literal201 to Literal109.
        /// </summary>
        internal static string Literal383() {
            string result;
            result = TextEncoding.GetString(Blob, 153610, 34);
            return result;
        }

        internal static string Literal384() {
            string result;
            result = TextEncoding.GetString(Blob, 229700, 48);
            return result;
        }

        internal static string Literal385() {
            string result;
            result = TextEncoding.GetString(Blob, 228332, 50);
            return result;
        }

        internal static string Literal386() {
            string result;
            result = TextEncoding.GetString(Blob, 150382, 38);
            return result;
        }

        internal static string Literal387() {
            string result;
            result = TextEncoding.GetString(Blob, 93652, 28);
            return result;
        }

        internal static string Literal388() {
            string result;
            result = TextEncoding.GetString(Blob, 92954, 26);
            return result;
        }

        internal static string Literal389() {
            string result;
            result = TextEncoding.GetString(Blob, 146984, 34);
            return result;
        }

        internal static string Literal390() {
            string result;
            result = TextEncoding.GetString(Blob, 91196, 34);
            return result;
        }

        internal static string Literal391() {
            string result;
            result = TextEncoding.GetString(Blob, 25860, 34);
            return result;
        }

        internal static string Literal392() {
            string result;
            result = TextEncoding.GetString(Blob, 89050, 30);
            return result;
        }

        internal static string Literal393() {
            string result;
            result = TextEncoding.GetString(Blob, 88432, 42);
            return result;
        }

        internal static string Literal394() {
            string result;
            result = TextEncoding.GetString(Blob, 142744, 54);
            return result;
        }

        internal static string Literal395() {
            string result;
            result = TextEncoding.GetString(Blob, 85986, 52);
            return result;
        }

        internal static string Literal396() {
            string result;
            result = TextEncoding.GetString(Blob, 139610, 52);
            return result;
        }

        internal static string Literal397() {
            string result;
            result = TextEncoding.GetString(Blob, 30548, 16);
            return result;
        }

        internal static string Literal398() {
            string result;
            result = TextEncoding.GetString(Blob, 166642, 30);
            return result;
        }

        /// <summary>
        /// Literal399 and Literal402 both start at 105062. Literal399 reads 34 bytes and Literal402
        /// reads 14, so Literal402's text comes from this slice's first 14 bytes.
        /// </summary>
        internal static string Literal399() {
            string result;
            result = TextEncoding.GetString(Blob, 105062, 34);
            return result;
        }

        internal static string Literal400() {
            string result;
            result = TextEncoding.GetString(Blob, 161794, 36);
            return result;
        }

        internal static string Literal401() {
            string result;
            result = TextEncoding.GetString(Blob, 107544, 28);
            return result;
        }

        /// <summary>
        /// Literal402 is the 14-byte prefix of Literal399's slice at 105062.
        /// </summary>
        internal static string Literal402() {
            string result;
            result = TextEncoding.GetString(Blob, 105062, 14);
            return result;
        }

        internal static string Literal403() {
            string result;
            result = TextEncoding.GetString(Blob, 108160, 16);
            return result;
        }

        internal static string Literal404() {
            string result;
            result = TextEncoding.GetString(Blob, 8338, 8);
            return result;
        }

        internal static string Literal405() {
            string result;
            result = TextEncoding.GetString(Blob, 108952, 30);
            return result;
        }

        internal static string Literal406() {
            string result;
            result = TextEncoding.GetString(Blob, 213336, 38);
            return result;
        }

        internal static string Literal407() {
            string result;
            result = TextEncoding.GetString(Blob, 134602, 44);
            return result;
        }

        internal static string Literal408() {
            string result;
            result = TextEncoding.GetString(Blob, 132978, 44);
            return result;
        }

        internal static string Literal409() {
            string result;
            result = TextEncoding.GetString(Blob, 210150, 56);
            return result;
        }

        internal static string Literal410() {
            string result;
            result = TextEncoding.GetString(Blob, 131092, 56);
            return result;
        }

        internal static string Literal411() {
            string result;
            result = TextEncoding.GetString(Blob, 129218, 64);
            return result;
        }

        internal static string Literal412() {
            string result;
            result = TextEncoding.GetString(Blob, 206294, 58);
            return result;
        }

        internal static string Literal413() {
            string result;
            result = TextEncoding.GetString(Blob, 204384, 42);
            return result;
        }

        internal static string Literal414() {
            string result;
            result = TextEncoding.GetString(Blob, 124908, 42);
            return result;
        }

        internal static string Literal415() {
            string result;
            result = TextEncoding.GetString(Blob, 124256, 46);
            return result;
        }

        /// <summary>
        /// Literal416 is the last accessor. It reads 42 bytes from 123232 and ends before 123274.
        /// Like every other accessor, it decodes on each call and depends only on Blob and
        /// TextEncoding.
        /// </summary>
        internal static string Literal416() {
            string result;
            result = TextEncoding.GetString(Blob, 123232, 42);
            return result;
        }
    }
}
