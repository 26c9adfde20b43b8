/*
 * Each DecodeText accessor turns one fixed slice of the shared Blob byte array into a string,
 * using the class's TextEncoding member. Every accessor is static and takes no arguments, and each
 * passes a hard-coded start offset and byte count. The returned text therefore depends only on
 * Blob's bytes and on TextEncoding at the moment of the call. Slices are not declared in offset
 * order, and many share bytes: some start at the same offset with different lengths, some sit
 * inside a larger slice, and some end exactly where another begins. Nothing here stores a result,
 * so each call decodes its bytes again.
 */
using System.Text;

namespace Pelvera.DocKIT.UX.View
{
    sealed public partial class StringTable
    {
        /// <summary>
        /// Reads the 56 bytes at offsets 164084 through 164139. Encoding.GetString(byte[], int,
        /// int) throws ArgumentOutOfRangeException when index plus count runs past the array's end,
        /// so Blob must hold at least 164140 bytes for this call to return anything.
        /// </summary>
        internal static string DecodeText001()
        {
            return TextEncoding.GetString(Blob, 164084, 56);
        }

        /// <summary>
        /// Reads 26 bytes, offsets 167694 through 167719. That range starts 486 bytes after
        /// DecodeText003's slice ends at 167207, so the two share no bytes.
        /// </summary>
        internal static string DecodeText002()
        {
            return TextEncoding.GetString(Blob, 167694, 26);
        }

        /// <summary>
        /// Reads 72 bytes, offsets 167136 through 167207. Declaration order says nothing about
        /// position in Blob: this accessor sits between two that read at 167694 and 22048.
        /// </summary>
        internal static string DecodeText003()
        {
            return TextEncoding.GetString(Blob, 167136, 72);
        }

        /// <summary>
        /// Reads 32 bytes, offsets 22048 through 22079. The nearest slice above it, DecodeText288,
        /// begins 14 bytes later at 22094.
        /// </summary>
        internal static string DecodeText004()
        {
            return TextEncoding.GetString(Blob, 22048, 32);
        }

        /// <summary>
        /// Reads 22 bytes, offsets 171788 through 171809. DecodeText123's 108-byte slice ends 476
        /// bytes earlier, at 171311.
        /// </summary>
        internal static string DecodeText005()
        {
            return TextEncoding.GetString(Blob, 171788, 22);
        }

        /// <summary>
        /// Reads 8 bytes, offsets 5564 through 5571. DecodeText224 starts 48 bytes after this slice
        /// ends, at 5620.
        /// </summary>
        internal static string DecodeText006()
        {
            return TextEncoding.GetString(Blob, 5564, 8);
        }

        /// <summary>
        /// Reads 8 bytes, offsets 1452 through 1459. This lies just past DecodeText149 and
        /// DecodeText167, which both end at byte 1425.
        /// </summary>
        internal static string DecodeText007()
        {
            return TextEncoding.GetString(Blob, 1452, 8);
        }

        /// <summary>
        /// Reads 54 bytes, offsets 174256 through 174309. Every offset and byte count in this table
        /// is even, including this pair.
        /// </summary>
        internal static string DecodeText008()
        {
            return TextEncoding.GetString(Blob, 174256, 54);
        }

        internal static string DecodeText009()
        {
            return TextEncoding.GetString(Blob, 198024, 38);
        }

        /// <summary>
        /// Reads 26 bytes, offsets 196604 through 196629. The range begins exactly where
        /// DecodeText281's 106 bytes from 196498 stop (196498 + 106 = 196604), so the two slices
        /// are back to back with no gap.
        /// </summary>
        internal static string DecodeText010()
        {
            return TextEncoding.GetString(Blob, 196604, 26);
        }

        internal static string DecodeText011()
        {
            return TextEncoding.GetString(Blob, 172482, 38);
        }

        /// <summary>
        /// Reads 72 bytes, offsets 201376 through 201447. It starts 72 bytes after DecodeText016's
        /// range ends (201166 + 138 = 201304).
        /// </summary>
        internal static string DecodeText012()
        {
            return TextEncoding.GetString(Blob, 201376, 72);
        }

        internal static string DecodeText013()
        {
            return TextEncoding.GetString(Blob, 205334, 38);
        }

        /// <summary>
        /// Reads 100 bytes, offsets 204212 through 204311. It is one of the longer slices, and
        /// callers get it as a single string.
        /// </summary>
        internal static string DecodeText014()
        {
            return TextEncoding.GetString(Blob, 204212, 100);
        }

        /// <summary>
        /// Reads 114 bytes, offsets 147856 through 147969. DecodeText346's range (147132 + 92 =
        /// 147224) ends well before this one begins.
        /// </summary>
        internal static string DecodeText015()
        {
            return TextEncoding.GetString(Blob, 147856, 114);
        }

        /// <summary>
        /// Reads 138 bytes, offsets 201166 through 201303. It shares no bytes with DecodeText012,
        /// which starts 72 bytes after this range ends.
        /// </summary>
        internal static string DecodeText016()
        {
            return TextEncoding.GetString(Blob, 201166, 138);
        }

        /// <summary>
        /// Reads 46 bytes, offsets 214342 through 214387. DecodeText121 reads 40 bytes from 214302,
        /// and 214302 + 40 = 214342, so that slice ends exactly where this one begins.
        /// </summary>
        internal static string DecodeText017()
        {
            return TextEncoding.GetString(Blob, 214342, 46);
        }

        internal static string DecodeText018()
        {
            return TextEncoding.GetString(Blob, 213004, 54);
        }

        /// <summary>
        /// Reads 56 bytes, offsets 211600 through 211655. It sits between DecodeText130 (ending at
        /// 211139) and DecodeText032 (starting at 212408).
        /// </summary>
        internal static string DecodeText019()
        {
            return TextEncoding.GetString(Blob, 211600, 56);
        }

        internal static string DecodeText020()
        {
            return TextEncoding.GetString(Blob, 209842, 32);
        }

        /// <summary>
        /// Reads 44 bytes, offsets 220140 through 220183. DecodeText407 covers 220114 through
        /// 220139, so the two ranges are contiguous.
        /// </summary>
        internal static string DecodeText021()
        {
            return TextEncoding.GetString(Blob, 220140, 44);
        }

        /// <summary>
        /// Reads 16 bytes, offsets 23572 through 23587. DecodeText023 and DecodeText026 follow at
        /// 23636 and 23672, with gaps of 48 and 12 bytes between the three slices.
        /// </summary>
        internal static string DecodeText022()
        {
            return TextEncoding.GetString(Blob, 23572, 16);
        }

        internal static string DecodeText023()
        {
            return TextEncoding.GetString(Blob, 23636, 24);
        }

        /// <summary>
        /// Reads 16 bytes, offsets 51052 through 51067. This starts two bytes after DecodeText060's
        /// range ends at 51049.
        /// </summary>
        internal static string DecodeText024()
        {
            return TextEncoding.GetString(Blob, 51052, 16);
        }

        internal static string DecodeText025()
        {
            return TextEncoding.GetString(Blob, 17176, 12);
        }

        internal static string DecodeText026()
        {
            return TextEncoding.GetString(Blob, 23672, 30);
        }

        /// <summary>
        /// Reads 16 bytes, offsets 48452 through 48467. The next byte, 48468, is where
        /// DecodeText200 and DecodeText201 both begin.
        /// </summary>
        internal static string DecodeText027()
        {
            return TextEncoding.GetString(Blob, 48452, 16);
        }

        internal static string DecodeText028()
        {
            return TextEncoding.GetString(Blob, 47974, 16);
        }

        /// <summary>
        /// Reads 18 bytes, offsets 9112 through 9129. DecodeText049 reads the same length from
        /// 9090, ending at 9107, four bytes before this range.
        /// </summary>
        internal static string DecodeText029()
        {
            return TextEncoding.GetString(Blob, 9112, 18);
        }

        internal static string DecodeText030()
        {
            return TextEncoding.GetString(Blob, 224004, 18);
        }

        internal static string DecodeText031()
        {
            return TextEncoding.GetString(Blob, 206104, 22);
        }

        internal static string DecodeText032()
        {
            return TextEncoding.GetString(Blob, 212408, 40);
        }

        /// <summary>
        /// Reads 112 bytes, offsets 230134 through 230245. DecodeText1832's 14 bytes at 230012 end
        /// at 230025, below this range.
        /// </summary>
        internal static string DecodeText033()
        {
            return TextEncoding.GetString(Blob, 230134, 112);
        }

        internal static string DecodeText034()
        {
            return TextEncoding.GetString(Blob, 198890, 24);
        }

        /// <summary>
        /// Reads 624 bytes, offsets 231346 through 231969. Only DecodeText116, DecodeText172 and
        /// DecodeText285 read more in one call.
        /// </summary>
        internal static string DecodeText035()
        {
            return TextEncoding.GetString(Blob, 231346, 624);
        }

        internal static string DecodeText036()
        {
            return TextEncoding.GetString(Blob, 251318, 44);
        }

        /// <summary>
        /// Reads 46 bytes, offsets 115354 through 115399. DecodeText038 and DecodeText039 use the
        /// same length at 114644 and 113532, but all three ranges are separate.
        /// </summary>
        internal static string DecodeText037()
        {
            return TextEncoding.GetString(Blob, 115354, 46);
        }

        internal static string DecodeText038()
        {
            return TextEncoding.GetString(Blob, 114644, 46);
        }

        internal static string DecodeText039()
        {
            return TextEncoding.GetString(Blob, 113532, 46);
        }

        /// <summary>
        /// Reads 40 bytes, offsets 1988 through 2027. DecodeText404's four bytes at 2150 are the
        /// next slice above.
        /// </summary>
        internal static string DecodeText040()
        {
            return TextEncoding.GetString(Blob, 1988, 40);
        }

        /// <summary>
        /// Reads 64 bytes, offsets 109794 through 109857. Since 109794 + 64 = 109858, this range
        /// ends right where DecodeText350 begins.
        /// </summary>
        internal static string DecodeText041()
        {
            return TextEncoding.GetString(Blob, 109794, 64);
        }

        /// <summary>
        /// Reads only 2 bytes, at offsets 6 and 7. Two bytes is the smallest count in the table,
        /// shared with DecodeText058, 063, 286, 332, 333, 361, 400 and 409.
        /// </summary>
        internal static string DecodeText042()
        {
            return TextEncoding.GetString(Blob, 6, 2);
        }

        internal static string DecodeText043()
        {
            return TextEncoding.GetString(Blob, 219552, 32);
        }

        /// <summary>
        /// Reads 222 bytes, offsets 46436 through 46657. DecodeText138 starts 220 bytes past this
        /// range, at 46878.
        /// </summary>
        internal static string DecodeText044()
        {
            return TextEncoding.GetString(Blob, 46436, 222);
        }

        /// <summary>
        /// Reads 210 bytes, offsets 40540 through 40749. DecodeText075's six bytes at 40390 end 144
        /// bytes before this range starts.
        /// </summary>
        internal static string DecodeText045()
        {
            return TextEncoding.GetString(Blob, 40540, 210);
        }

        internal static string DecodeText046()
        {
            return TextEncoding.GetString(Blob, 251848, 18);
        }

        internal static string DecodeText047()
        {
            return TextEncoding.GetString(Blob, 13354, 32);
        }

        internal static string DecodeText048()
        {
            return TextEncoding.GetString(Blob, 10948, 46);
        }

        internal static string DecodeText049()
        {
            return TextEncoding.GetString(Blob, 9090, 18);
        }

        internal static string DecodeText050()
        {
            return TextEncoding.GetString(Blob, 8546, 46);
        }

        internal static string DecodeText051()
        {
            return TextEncoding.GetString(Blob, 223196, 18);
        }

        /// <summary>
        /// Reads 46 bytes starting at 6626, which ends at 6671. DecodeText053 starts at the same
        /// offset with only 38 bytes, so its bytes are the first 38 of these.
        /// </summary>
        internal static string DecodeText052()
        {
            return TextEncoding.GetString(Blob, 6626, 46);
        }

        /// <summary>
        /// Reads 38 bytes, offsets 6626 through 6663, a byte-level prefix of DecodeText052's range.
        /// Whether the two decoded strings also share a textual prefix depends on how TextEncoding
        /// maps those bytes.
        /// </summary>
        internal static string DecodeText053()
        {
            return TextEncoding.GetString(Blob, 6626, 38);
        }

        /// <summary>
        /// Reads 30 bytes, offsets 33176 through 33205. DecodeText061 reads 48 bytes from the same
        /// start, so all of these bytes also appear in that slice.
        /// </summary>
        internal static string DecodeText054()
        {
            return TextEncoding.GetString(Blob, 33176, 30);
        }

        internal static string DecodeText055()
        {
            return TextEncoding.GetString(Blob, 71952, 22);
        }

        internal static string DecodeText056()
        {
            return TextEncoding.GetString(Blob, 70970, 22);
        }

        internal static string DecodeText057()
        {
            return TextEncoding.GetString(Blob, 70476, 52);
        }

        /// <summary>
        /// Reads 2 bytes, offsets 68828 and 68829. DecodeText324 starts at 68830, directly after
        /// them.
        /// </summary>
        internal static string DecodeText058()
        {
            return TextEncoding.GetString(Blob, 68828, 2);
        }

        /// <summary>
        /// Reads 30 bytes from 32668, ending at 32697. DecodeText081 reads 82 bytes from the same
        /// offset, so this range is the first 30 bytes of that one.
        /// </summary>
        internal static string DecodeText059()
        {
            return TextEncoding.GetString(Blob, 32668, 30);
        }

        /// <summary>
        /// Reads 44 bytes, offsets 51006 through 51049. DecodeText245 spans 50900 + 106 = 51006, so
        /// it ends exactly where this slice starts.
        /// </summary>
        internal static string DecodeText060()
        {
            return TextEncoding.GetString(Blob, 51006, 44);
        }

        /// <summary>
        /// Reads 48 bytes from 33176, ending at 33223. Its first 30 bytes are the whole of
        /// DecodeText054's range.
        /// </summary>
        internal static string DecodeText061()
        {
            return TextEncoding.GetString(Blob, 33176, 48);
        }

        internal static string DecodeText062()
        {
            return TextEncoding.GetString(Blob, 64990, 22);
        }

        /// <summary>
        /// Reads 2 bytes, offsets 1740 and 1741. This is one of the two-byte slices near the front
        /// of Blob.
        /// </summary>
        internal static string DecodeText063()
        {
            return TextEncoding.GetString(Blob, 1740, 2);
        }

        internal static string DecodeText064()
        {
            return TextEncoding.GetString(Blob, 64584, 24);
        }

        internal static string DecodeText065()
        {
            return TextEncoding.GetString(Blob, 63316, 22);
        }

        internal static string DecodeText066()
        {
            return TextEncoding.GetString(Blob, 62164, 18);
        }

        /// <summary>
        /// Reads 4 bytes, offsets 8364 through 8367. DecodeText256 starts 75 bytes later, at 8442.
        /// </summary>
        internal static string DecodeText067()
        {
            return TextEncoding.GetString(Blob, 8364, 4);
        }

        /// <summary>
        /// Reads 10 bytes from 93358, ending at 93367. DecodeText099 reads 36 bytes from the same
        /// offset, so these 10 bytes are its opening bytes.
        /// </summary>
        internal static string DecodeText068()
        {
            return TextEncoding.GetString(Blob, 93358, 10);
        }

        internal static string DecodeText069()
        {
            return TextEncoding.GetString(Blob, 61044, 12);
        }

        internal static string DecodeText070()
        {
            return TextEncoding.GetString(Blob, 43816, 14);
        }

        internal static string DecodeText071()
        {
            return TextEncoding.GetString(Blob, 60114, 12);
        }

        internal static string DecodeText072()
        {
            return TextEncoding.GetString(Blob, 59140, 24);
        }

        internal static string DecodeText073()
        {
            return TextEncoding.GetString(Blob, 58718, 18);
        }

        internal static string DecodeText074()
        {
            return TextEncoding.GetString(Blob, 58404, 34);
        }

        /// <summary>
        /// Reads 6 bytes, offsets 40390 through 40395. The range lies 144 bytes below the start of
        /// DecodeText045's 210-byte slice.
        /// </summary>
        internal static string DecodeText075()
        {
            return TextEncoding.GetString(Blob, 40390, 6);
        }

        internal static string DecodeText076()
        {
            return TextEncoding.GetString(Blob, 57512, 36);
        }

        internal static string DecodeText077()
        {
            return TextEncoding.GetString(Blob, 99330, 10);
        }

        internal static string DecodeText078()
        {
            return TextEncoding.GetString(Blob, 56652, 66);
        }

        /// <summary>
        /// Reads 54 bytes, offsets 55214 through 55267. DecodeText244 covers 55120 + 94 = 55214, so
        /// the two ranges meet with no gap.
        /// </summary>
        internal static string DecodeText079()
        {
            return TextEncoding.GetString(Blob, 55214, 54);
        }

        internal static string DecodeText080()
        {
            return TextEncoding.GetString(Blob, 35246, 26);
        }

        /// <summary>
        /// Reads 82 bytes from 32668, ending at 32749. The first 30 bytes of this range are also
        /// returned, on their own, by DecodeText059.
        /// </summary>
        internal static string DecodeText081()
        {
            return TextEncoding.GetString(Blob, 32668, 82);
        }

        internal static string DecodeText082()
        {
            return TextEncoding.GetString(Blob, 79014, 28);
        }

        internal static string DecodeText083()
        {
            return TextEncoding.GetString(Blob, 78532, 18);
        }

        /// <summary>
        /// Reads 4 bytes, offsets 32538 through 32541. DecodeText192 begins at 32542, directly
        /// after.
        /// </summary>
        internal static string DecodeText084()
        {
            return TextEncoding.GetString(Blob, 32538, 4);
        }

        internal static string DecodeText085()
        {
            return TextEncoding.GetString(Blob, 77136, 86);
        }

        internal static string DecodeText086()
        {
            return TextEncoding.GetString(Blob, 74950, 70);
        }

        /// <summary>
        /// Reads 60 bytes from 65512, ending at 65571. DecodeText088 reads the first 50 of these
        /// bytes.
        /// </summary>
        internal static string DecodeText087()
        {
            return TextEncoding.GetString(Blob, 65512, 60);
        }

        /// <summary>
        /// Reads 50 bytes from 65512, ending at 65561. That is ten bytes short of DecodeText087's
        /// range from the same start.
        /// </summary>
        internal static string DecodeText088()
        {
            return TextEncoding.GetString(Blob, 65512, 50);
        }

        /// <summary>
        /// Reads 64 bytes from 73186, ending at 73249. DecodeText092 reads only the first 46 of
        /// them.
        /// </summary>
        internal static string DecodeText089()
        {
            return TextEncoding.GetString(Blob, 73186, 64);
        }

        internal static string DecodeText090()
        {
            return TextEncoding.GetString(Blob, 88910, 66);
        }

        internal static string DecodeText091()
        {
            return TextEncoding.GetString(Blob, 87382, 56);
        }

        /// <summary>
        /// Reads 46 bytes from 73186, ending at 73231. All of them lie inside DecodeText089's
        /// 64-byte range.
        /// </summary>
        internal static string DecodeText092()
        {
            return TextEncoding.GetString(Blob, 73186, 46);
        }

        /// <summary>
        /// Reads 38 bytes from 92388, ending at 92425. DecodeText100 reads 52 bytes from the same
        /// offset, so this range is its first 38 bytes.
        /// </summary>
        internal static string DecodeText093()
        {
            return TextEncoding.GetString(Blob, 92388, 38);
        }

        internal static string DecodeText094()
        {
            return TextEncoding.GetString(Blob, 83262, 54);
        }

        internal static string DecodeText095()
        {
            return TextEncoding.GetString(Blob, 96504, 48);
        }

        internal static string DecodeText096()
        {
            return TextEncoding.GetString(Blob, 95398, 20);
        }

        /// <summary>
        /// Reads 22 bytes, offsets 139310 through 139331. It begins 26 bytes after DecodeText373's
        /// range ends at 139283.
        /// </summary>
        internal static string DecodeText097()
        {
            return TextEncoding.GetString(Blob, 139310, 22);
        }

        internal static string DecodeText098()
        {
            return TextEncoding.GetString(Blob, 94788, 50);
        }

        /// <summary>
        /// Reads 36 bytes from 93358, ending at 93393. Its first 10 bytes are DecodeText068's whole
        /// range.
        /// </summary>
        internal static string DecodeText099()
        {
            return TextEncoding.GetString(Blob, 93358, 36);
        }

        /// <summary>
        /// Reads 52 bytes from 92388, ending at 92439. It extends DecodeText093's 38-byte range by
        /// 14 bytes.
        /// </summary>
        internal static string DecodeText100()
        {
            return TextEncoding.GetString(Blob, 92388, 52);
        }

        internal static string DecodeText101()
        {
            return TextEncoding.GetString(Blob, 99532, 42);
        }

        /// <summary>
        /// Reads 64 bytes from 90226, ending at 90289. DecodeText103 reads the first 52 bytes of
        /// the same range.
        /// </summary>
        internal static string DecodeText102()
        {
            return TextEncoding.GetString(Blob, 90226, 64);
        }

        /// <summary>
        /// Reads 52 bytes from 90226, ending at 90277, a prefix in bytes of DecodeText102's range.
        /// </summary>
        internal static string DecodeText103()
        {
            return TextEncoding.GetString(Blob, 90226, 52);
        }

        internal static string DecodeText104()
        {
            return TextEncoding.GetString(Blob, 101474, 54);
        }

        internal static string DecodeText105()
        {
            return TextEncoding.GetString(Blob, 119966, 20);
        }

        /// <summary>
        /// Reads 10 bytes, offsets 175694 through 175703. These lie inside DecodeText285's
        /// 18708-byte range, which starts 220 bytes earlier at 175474.
        /// </summary>
        internal static string DecodeText106()
        {
            return TextEncoding.GetString(Blob, 175694, 10);
        }

        internal static string DecodeText107()
        {
            return TextEncoding.GetString(Blob, 118242, 44);
        }

        internal static string DecodeText108()
        {
            return TextEncoding.GetString(Blob, 119358, 36);
        }

        internal static string DecodeText109()
        {
            return TextEncoding.GetString(Blob, 117128, 44);
        }

        internal static string DecodeText110()
        {
            return TextEncoding.GetString(Blob, 108068, 52);
        }

        internal static string DecodeText111()
        {
            return TextEncoding.GetString(Blob, 6138, 12);
        }

        internal static string DecodeText112()
        {
            return TextEncoding.GetString(Blob, 112422, 40);
        }

        internal static string DecodeText113()
        {
            return TextEncoding.GetString(Blob, 110626, 16);
        }

        internal static string DecodeText114()
        {
            return TextEncoding.GetString(Blob, 121934, 50);
        }

        internal static string DecodeText115()
        {
            return TextEncoding.GetString(Blob, 158600, 30);
        }

        /// <summary>
        /// Reads 712 bytes, offsets 157056 through 157767. DecodeText390's range ends at 156831,
        /// below this one.
        /// </summary>
        internal static string DecodeText116()
        {
            return TextEncoding.GetString(Blob, 157056, 712);
        }

        internal static string DecodeText117()
        {
            return TextEncoding.GetString(Blob, 138034, 30);
        }

        /// <summary>
        /// Reads 562 bytes, offsets 136460 through 137021. DecodeText358 starts at 137500, past
        /// this range's end.
        /// </summary>
        internal static string DecodeText118()
        {
            return TextEncoding.GetString(Blob, 136460, 562);
        }

        internal static string DecodeText119()
        {
            return TextEncoding.GetString(Blob, 77068, 40);
        }

        internal static string DecodeText120()
        {
            return TextEncoding.GetString(Blob, 49686, 44);
        }

        /// <summary>
        /// Reads 40 bytes, offsets 214302 through 214341. The last byte sits just before
        /// DecodeText017's first byte at 214342.
        /// </summary>
        internal static string DecodeText121()
        {
            return TextEncoding.GetString(Blob, 214302, 40);
        }

        /// <summary>
        /// Reads 52 bytes from 172414, ending at 172465. DecodeText125 reads the first 42 of these
        /// bytes.
        /// </summary>
        internal static string DecodeText122()
        {
            return TextEncoding.GetString(Blob, 172414, 52);
        }

        internal static string DecodeText123()
        {
            return TextEncoding.GetString(Blob, 171204, 108);
        }

        internal static string DecodeText124()
        {
            return TextEncoding.GetString(Blob, 166792, 88);
        }

        /// <summary>
        /// Reads 42 bytes from 172414, ending at 172455. All of them are shared with DecodeText122.
        /// </summary>
        internal static string DecodeText125()
        {
            return TextEncoding.GetString(Blob, 172414, 42);
        }

        internal static string DecodeText126()
        {
            return TextEncoding.GetString(Blob, 163762, 68);
        }

        internal static string DecodeText127()
        {
            return TextEncoding.GetString(Blob, 161914, 124);
        }

        internal static string DecodeText128()
        {
            return TextEncoding.GetString(Blob, 226608, 26);
        }

        internal static string DecodeText129()
        {
            return TextEncoding.GetString(Blob, 225722, 120);
        }

        internal static string DecodeText130()
        {
            return TextEncoding.GetString(Blob, 211092, 48);
        }

        /// <summary>
        /// Reads 4 bytes, offsets 5894 through 5897. DecodeText258's 180-byte range starts 32 bytes
        /// later, at 5930.
        /// </summary>
        internal static string DecodeText131()
        {
            return TextEncoding.GetString(Blob, 5894, 4);
        }

        internal static string DecodeText132()
        {
            return TextEncoding.GetString(Blob, 220704, 106);
        }

        internal static string DecodeText133()
        {
            return TextEncoding.GetString(Blob, 163284, 114);
        }

        internal static string DecodeText134()
        {
            return TextEncoding.GetString(Blob, 146950, 18);
        }

        /// <summary>
        /// Reads 142 bytes, offsets 214460 through 214601. It begins 72 bytes after DecodeText017's
        /// range ends at 214387.
        /// </summary>
        internal static string DecodeText135()
        {
            return TextEncoding.GetString(Blob, 214460, 142);
        }

        internal static string DecodeText136()
        {
            return TextEncoding.GetString(Blob, 210874, 46);
        }

        internal static string DecodeText137()
        {
            return TextEncoding.GetString(Blob, 7822, 8);
        }

        internal static string DecodeText138()
        {
            return TextEncoding.GetString(Blob, 46878, 8);
        }

        /// <summary>
        /// Reads 176 bytes, offsets 209650 through 209825. DecodeText020 starts 16 bytes after this
        /// range ends, at 209842.
        /// </summary>
        internal static string DecodeText139()
        {
            return TextEncoding.GetString(Blob, 209650, 176);
        }

        /// <summary>
        /// Reads 128 bytes, offsets 205680 through 205807. Because 205680 + 128 = 205808,
        /// DecodeText278 starts on the next byte.
        /// </summary>
        internal static string DecodeText140()
        {
            return TextEncoding.GetString(Blob, 205680, 128);
        }

        internal static string DecodeText141()
        {
            return TextEncoding.GetString(Blob, 202396, 14);
        }

        /// <summary>
        /// Reads 14 bytes, offsets 13386 through 13399. DecodeText047 covers 13354 + 32 = 13386, so
        /// the two slices are contiguous.
        /// </summary>
        internal static string DecodeText142()
        {
            return TextEncoding.GetString(Blob, 13386, 14);
        }

        /// <summary>
        /// Reads 30 bytes, offsets 52160 through 52189. This is the first of five nearby slices:
        /// 052210 to 52227, 52278 to 52301, 52306 to 52313 and 52332 to 52357 follow through
        /// DecodeText148, and none of them overlap.
        /// </summary>
        internal static string DecodeText143()
        {
            return TextEncoding.GetString(Blob, 52160, 30);
        }

        internal static string DecodeText144()
        {
            return TextEncoding.GetString(Blob, 52210, 18);
        }

        internal static string DecodeText145()
        {
            return TextEncoding.GetString(Blob, 628, 10);
        }

        internal static string DecodeText146()
        {
            return TextEncoding.GetString(Blob, 52278, 24);
        }

        internal static string DecodeText147()
        {
            return TextEncoding.GetString(Blob, 52306, 8);
        }

        internal static string DecodeText148()
        {
            return TextEncoding.GetString(Blob, 52332, 26);
        }

        /// <summary>
        /// Reads 46 bytes, offsets 1380 through 1425. DecodeText167 reads 62 bytes from 1364 and
        /// ends on the same byte, so this range is the last 46 bytes of that one.
        /// </summary>
        internal static string DecodeText149()
        {
            return TextEncoding.GetString(Blob, 1380, 46);
        }

        internal static string DecodeText150()
        {
            return TextEncoding.GetString(Blob, 195968, 28);
        }

        internal static string DecodeText151()
        {
            return TextEncoding.GetString(Blob, 213754, 30);
        }

        internal static string DecodeText152()
        {
            return TextEncoding.GetString(Blob, 129364, 108);
        }

        internal static string DecodeText153()
        {
            return TextEncoding.GetString(Blob, 28712, 28);
        }

        internal static string DecodeText154()
        {
            return TextEncoding.GetString(Blob, 231074, 46);
        }

        /// <summary>
        /// Reads 178 bytes, offsets 233022 through 233199. DecodeText158 follows at 233468.
        /// </summary>
        internal static string DecodeText155()
        {
            return TextEncoding.GetString(Blob, 233022, 178);
        }

        internal static string DecodeText156()
        {
            return TextEncoding.GetString(Blob, 239186, 140);
        }

        internal static string DecodeText157()
        {
            return TextEncoding.GetString(Blob, 235396, 70);
        }

        internal static string DecodeText158()
        {
            return TextEncoding.GetString(Blob, 233468, 44);
        }

        internal static string DecodeText159()
        {
            return TextEncoding.GetString(Blob, 24766, 10);
        }

        /// <summary>
        /// Reads 6 bytes, offsets 98 through 103, near the front of Blob.
        /// </summary>
        internal static string DecodeText160()
        {
            return TextEncoding.GetString(Blob, 98, 6);
        }

        internal static string DecodeText161()
        {
            return TextEncoding.GetString(Blob, 245340, 46);
        }

        internal static string DecodeText162()
        {
            return TextEncoding.GetString(Blob, 250326, 18);
        }

        internal static string DecodeText163()
        {
            return TextEncoding.GetString(Blob, 249876, 50);
        }

        internal static string DecodeText164()
        {
            return TextEncoding.GetString(Blob, 247056, 38);
        }

        internal static string DecodeText165()
        {
            return TextEncoding.GetString(Blob, 6844, 88);
        }

        internal static string DecodeText166()
        {
            return TextEncoding.GetString(Blob, 4476, 100);
        }

        /// <summary>
        /// Reads 62 bytes, offsets 1364 through 1425. It starts 16 bytes before DecodeText149 but
        /// ends on the same byte.
        /// </summary>
        internal static string DecodeText167()
        {
            return TextEncoding.GetString(Blob, 1364, 62);
        }

        internal static string DecodeText168()
        {
            return TextEncoding.GetString(Blob, 240970, 42);
        }

        /// <summary>
        /// Reads 16 bytes from 8592, ending at 8607. DecodeText050 covers 8546 + 46 = 8592, so it
        /// ends where this slice starts. DecodeText171 reads 74 bytes from this same offset.
        /// </summary>
        internal static string DecodeText169()
        {
            return TextEncoding.GetString(Blob, 8592, 16);
        }

        internal static string DecodeText170()
        {
            return TextEncoding.GetString(Blob, 19332, 22);
        }

        /// <summary>
        /// Reads 74 bytes from 8592, ending at 8665. Its first 16 bytes are DecodeText169's whole
        /// range.
        /// </summary>
        internal static string DecodeText171()
        {
            return TextEncoding.GetString(Blob, 8592, 74);
        }

        /// <summary>
        /// Reads 688 bytes, offsets 18180 through 18867. DecodeText409's two bytes at 18378 lie
        /// inside this range, 198 bytes in.
        /// </summary>
        internal static string DecodeText172()
        {
            return TextEncoding.GetString(Blob, 18180, 688);
        }

        internal static string DecodeText173()
        {
            return TextEncoding.GetString(Blob, 9854, 36);
        }

        internal static string DecodeText174()
        {
            return TextEncoding.GetString(Blob, 97360, 26);
        }

        internal static string DecodeText175()
        {
            return TextEncoding.GetString(Blob, 38814, 24);
        }

        internal static string DecodeText176()
        {
            return TextEncoding.GetString(Blob, 11228, 52);
        }

        internal static string DecodeText177()
        {
            return TextEncoding.GetString(Blob, 11738, 20);
        }

        internal static string DecodeText178()
        {
            return TextEncoding.GetString(Blob, 96594, 14);
        }

        /// <summary>
        /// Reads 42 bytes, offsets 2946 through 2987. DecodeText180's eight bytes at 2968 lie
        /// wholly inside this range, 22 bytes in.
        /// </summary>
        internal static string DecodeText179()
        {
            return TextEncoding.GetString(Blob, 2946, 42);
        }

        /// <summary>
        /// Reads 8 bytes, offsets 2968 through 2975. All of them are part of DecodeText179's range.
        /// </summary>
        internal static string DecodeText180()
        {
            return TextEncoding.GetString(Blob, 2968, 8);
        }

        internal static string DecodeText181()
        {
            return TextEncoding.GetString(Blob, 14596, 48);
        }

        internal static string DecodeText182()
        {
            return TextEncoding.GetString(Blob, 60390, 18);
        }

        /// <summary>
        /// Reads 14 bytes, offsets 230012 through 230025. This ends 108 bytes below DecodeText033's
        /// start at 230134.
        /// </summary>
        internal static string DecodeText1832()
        {
            return TextEncoding.GetString(Blob, 230012, 14);
        }

        internal static string DecodeText184()
        {
            return TextEncoding.GetString(Blob, 16470, 64);
        }

        internal static string DecodeText185()
        {
            return TextEncoding.GetString(Blob, 44452, 14);
        }

        internal static string DecodeText186()
        {
            return TextEncoding.GetString(Blob, 17020, 14);
        }

        internal static string DecodeText187()
        {
            return TextEncoding.GetString(Blob, 65440, 36);
        }

        internal static string DecodeText188()
        {
            return TextEncoding.GetString(Blob, 17950, 28);
        }

        internal static string DecodeText189()
        {
            return TextEncoding.GetString(Blob, 19248, 32);
        }

        internal static string DecodeText190()
        {
            return TextEncoding.GetString(Blob, 12840, 72);
        }

        internal static string DecodeText191()
        {
            return TextEncoding.GetString(Blob, 21640, 86);
        }

        internal static string DecodeText192()
        {
            return TextEncoding.GetString(Blob, 32542, 52);
        }

        internal static string DecodeText193()
        {
            return TextEncoding.GetString(Blob, 31332, 50);
        }

        internal static string DecodeText194()
        {
            return TextEncoding.GetString(Blob, 29528, 64);
        }

        internal static string DecodeText195()
        {
            return TextEncoding.GetString(Blob, 27634, 140);
        }

        internal static string DecodeText196()
        {
            return TextEncoding.GetString(Blob, 50674, 42);
        }

        internal static string DecodeText197()
        {
            return TextEncoding.GetString(Blob, 63190, 40);
        }

        internal static string DecodeText198()
        {
            return TextEncoding.GetString(Blob, 54620, 36);
        }

        internal static string DecodeText199()
        {
            return TextEncoding.GetString(Blob, 45644, 44);
        }

        /// <summary>
        /// Reads 20 bytes from 48468, ending at 48487. DecodeText201 reads the first 14 of them,
        /// and DecodeText027 ends on the byte just before 48468.
        /// </summary>
        internal static string DecodeText200()
        {
            return TextEncoding.GetString(Blob, 48468, 20);
        }

        /// <summary>
        /// Reads 14 bytes from 48468, ending at 48481. All of them lie inside DecodeText200's
        /// range.
        /// </summary>
        internal static string DecodeText201()
        {
            return TextEncoding.GetString(Blob, 48468, 14);
        }

        /// <summary>
        /// Reads 56 bytes, offsets 38360 through 38415. Since 38360 + 56 = 38416, DecodeText302
        /// starts on the next byte.
        /// </summary>
        internal static string DecodeText202()
        {
            return TextEncoding.GetString(Blob, 38360, 56);
        }

        internal static string DecodeText203()
        {
            return TextEncoding.GetString(Blob, 49632, 48);
        }

        internal static string DecodeText204()
        {
            return TextEncoding.GetString(Blob, 52656, 40);
        }

        internal static string DecodeText205()
        {
            return TextEncoding.GetString(Blob, 244226, 20);
        }

        internal static string DecodeText206()
        {
            return TextEncoding.GetString(Blob, 242314, 28);
        }

        internal static string DecodeText207()
        {
            return TextEncoding.GetString(Blob, 246596, 40);
        }

        internal static string DecodeText208()
        {
            return TextEncoding.GetString(Blob, 233652, 62);
        }

        internal static string DecodeText209()
        {
            return TextEncoding.GetString(Blob, 88474, 16);
        }

        internal static string DecodeText210()
        {
            return TextEncoding.GetString(Blob, 114994, 14);
        }

        internal static string DecodeText211()
        {
            return TextEncoding.GetString(Blob, 87664, 16);
        }

        internal static string DecodeText212()
        {
            return TextEncoding.GetString(Blob, 98996, 18);
        }

        /// <summary>
        /// Reads 112 bytes, offsets 57112 through 57223. DecodeText076 starts at 57512, past this
        /// range's end.
        /// </summary>
        internal static string DecodeText213()
        {
            return TextEncoding.GetString(Blob, 57112, 112);
        }

        /// <summary>
        /// Reads 118 bytes, offsets 61596 through 61713. DecodeText066 follows at 62164.
        /// </summary>
        internal static string DecodeText214()
        {
            return TextEncoding.GetString(Blob, 61596, 118);
        }

        /// <summary>
        /// Reads 28 bytes, offsets 54700 through 54727. DecodeText198 ends at 54655, below this
        /// range.
        /// </summary>
        internal static string DecodeText2152()
        {
            return TextEncoding.GetString(Blob, 54700, 28);
        }

        internal static string DecodeText216()
        {
            return TextEncoding.GetString(Blob, 53528, 24);
        }

        internal static string DecodeText217()
        {
            return TextEncoding.GetString(Blob, 58960, 22);
        }

        internal static string DecodeText218()
        {
            return TextEncoding.GetString(Blob, 58150, 50);
        }

        internal static string DecodeText219()
        {
            return TextEncoding.GetString(Blob, 65284, 28);
        }

        internal static string DecodeText220()
        {
            return TextEncoding.GetString(Blob, 51682, 28);
        }

        internal static string DecodeText221()
        {
            return TextEncoding.GetString(Blob, 7998, 24);
        }

        internal static string DecodeText222()
        {
            return TextEncoding.GetString(Blob, 63526, 16);
        }

        internal static string DecodeText223()
        {
            return TextEncoding.GetString(Blob, 70276, 56);
        }

        internal static string DecodeText224()
        {
            return TextEncoding.GetString(Blob, 5620, 10);
        }

        /// <summary>
        /// Reads 14 bytes, offsets 70630 through 70643. DecodeText233 reads 22 bytes from 70622 and
        /// ends on the same byte, so this range is its last 14 bytes.
        /// </summary>
        internal static string DecodeText225()
        {
            return TextEncoding.GetString(Blob, 70630, 14);
        }

        internal static string DecodeText226()
        {
            return TextEncoding.GetString(Blob, 11572, 10);
        }

        internal static string DecodeText227()
        {
            return TextEncoding.GetString(Blob, 74816, 36);
        }

        internal static string DecodeText228()
        {
            return TextEncoding.GetString(Blob, 2232, 10);
        }

        internal static string DecodeText229()
        {
            return TextEncoding.GetString(Blob, 209444, 42);
        }

        internal static string DecodeText230()
        {
            return TextEncoding.GetString(Blob, 76366, 20);
        }

        internal static string DecodeText231()
        {
            return TextEncoding.GetString(Blob, 64222, 46);
        }

        internal static string DecodeText232()
        {
            return TextEncoding.GetString(Blob, 54856, 38);
        }

        /// <summary>
        /// Reads 22 bytes, offsets 70622 through 70643. The range holds all 14 bytes that
        /// DecodeText225 returns.
        /// </summary>
        internal static string DecodeText233()
        {
            return TextEncoding.GetString(Blob, 70622, 22);
        }

        internal static string DecodeText234()
        {
            return TextEncoding.GetString(Blob, 78648, 14);
        }

        internal static string DecodeText235()
        {
            return TextEncoding.GetString(Blob, 77714, 40);
        }

        internal static string DecodeText236()
        {
            return TextEncoding.GetString(Blob, 80830, 32);
        }

        internal static string DecodeText237()
        {
            return TextEncoding.GetString(Blob, 1082, 24);
        }

        /// <summary>
        /// Reads 364 bytes, offsets 102266 through 102629. DecodeText251 starts at 103812, well
        /// after this range.
        /// </summary>
        internal static string DecodeText238()
        {
            return TextEncoding.GetString(Blob, 102266, 364);
        }

        /// <summary>
        /// Reads 108 bytes, offsets 92554 through 92661. The next byte, 92662, is where
        /// DecodeText343 and DecodeText345 both start.
        /// </summary>
        internal static string DecodeText239()
        {
            return TextEncoding.GetString(Blob, 92554, 108);
        }

        internal static string DecodeText240()
        {
            return TextEncoding.GetString(Blob, 70564, 24);
        }

        internal static string DecodeText241()
        {
            return TextEncoding.GetString(Blob, 78742, 26);
        }

        /// <summary>
        /// Reads 100 bytes, offsets 72688 through 72787. DecodeText315 covers 72514 + 174 = 72688,
        /// so the two slices are back to back.
        /// </summary>
        internal static string DecodeText242()
        {
            return TextEncoding.GetString(Blob, 72688, 100);
        }

        internal static string DecodeText243()
        {
            return TextEncoding.GetString(Blob, 84790, 96);
        }

        internal static string DecodeText244()
        {
            return TextEncoding.GetString(Blob, 55120, 94);
        }

        /// <summary>
        /// Reads 106 bytes, offsets 50900 through 51005. DecodeText060 begins on the following
        /// byte.
        /// </summary>
        internal static string DecodeText245()
        {
            return TextEncoding.GetString(Blob, 50900, 106);
        }

        internal static string DecodeText246()
        {
            return TextEncoding.GetString(Blob, 87508, 44);
        }

        internal static string DecodeText247()
        {
            return TextEncoding.GetString(Blob, 72376, 70);
        }

        internal static string DecodeText248()
        {
            return TextEncoding.GetString(Blob, 87950, 24);
        }

        internal static string DecodeText249()
        {
            return TextEncoding.GetString(Blob, 75516, 104);
        }

        /// <summary>
        /// Reads 132 bytes, offsets 98652 through 98783. DecodeText344 covers 98510 + 142 = 98652,
        /// so it ends right where this range starts.
        /// </summary>
        internal static string DecodeText250()
        {
            return TextEncoding.GetString(Blob, 98652, 132);
        }

        internal static string DecodeText251()
        {
            return TextEncoding.GetString(Blob, 103812, 36);
        }

        internal static string DecodeText252()
        {
            return TextEncoding.GetString(Blob, 109122, 44);
        }

        internal static string DecodeText253()
        {
            return TextEncoding.GetString(Blob, 112578, 32);
        }

        internal static string DecodeText254()
        {
            return TextEncoding.GetString(Blob, 111570, 78);
        }

        internal static string DecodeText255()
        {
            return TextEncoding.GetString(Blob, 8790, 16);
        }

        internal static string DecodeText256()
        {
            return TextEncoding.GetString(Blob, 8442, 30);
        }

        internal static string DecodeText257()
        {
            return TextEncoding.GetString(Blob, 7636, 66);
        }

        /// <summary>
        /// Reads 180 bytes, offsets 5930 through 6109. DecodeText111 starts 28 bytes later, at
        /// 6138.
        /// </summary>
        internal static string DecodeText258()
        {
            return TextEncoding.GetString(Blob, 5930, 180);
        }

        internal static string DecodeText259()
        {
            return TextEncoding.GetString(Blob, 646, 30);
        }

        /// <summary>
        /// Reads 212 bytes, offsets 251982 through 252193. This range ends farther into Blob than
        /// any other here, so Blob must hold at least 252194 bytes for this accessor to succeed.
        /// </summary>
        internal static string DecodeText260()
        {
            return TextEncoding.GetString(Blob, 251982, 212);
        }

        internal static string DecodeText261()
        {
            return TextEncoding.GetString(Blob, 246428, 122);
        }

        internal static string DecodeText262()
        {
            return TextEncoding.GetString(Blob, 242500, 60);
        }

        internal static string DecodeText263()
        {
            return TextEncoding.GetString(Blob, 241582, 66);
        }

        internal static string DecodeText264()
        {
            return TextEncoding.GetString(Blob, 239426, 48);
        }

        internal static string DecodeText265()
        {
            return TextEncoding.GetString(Blob, 248424, 12);
        }

        /// <summary>
        /// Reads 412 bytes, offsets 237210 through 237621. DecodeText406 starts at 237778, after
        /// this range.
        /// </summary>
        internal static string DecodeText266()
        {
            return TextEncoding.GetString(Blob, 237210, 412);
        }

        internal static string DecodeText267()
        {
            return TextEncoding.GetString(Blob, 225646, 24);
        }

        internal static string DecodeText268()
        {
            return TextEncoding.GetString(Blob, 224980, 30);
        }

        internal static string DecodeText269()
        {
            return TextEncoding.GetString(Blob, 224406, 94);
        }

        internal static string DecodeText270()
        {
            return TextEncoding.GetString(Blob, 221394, 30);
        }

        internal static string DecodeText271()
        {
            return TextEncoding.GetString(Blob, 220536, 26);
        }

        internal static string DecodeText272()
        {
            return TextEncoding.GetString(Blob, 219608, 136);
        }

        internal static string DecodeText273()
        {
            return TextEncoding.GetString(Blob, 216328, 6);
        }

        internal static string DecodeText274()
        {
            return TextEncoding.GetString(Blob, 216096, 104);
        }

        internal static string DecodeText275()
        {
            return TextEncoding.GetString(Blob, 213130, 96);
        }

        /// <summary>
        /// Reads 110 bytes, offsets 219400 through 219509. DecodeText408 covers 219350 + 50 =
        /// 219400, so it ends exactly where this one starts.
        /// </summary>
        internal static string DecodeText276()
        {
            return TextEncoding.GetString(Blob, 219400, 110);
        }

        internal static string DecodeText277()
        {
            return TextEncoding.GetString(Blob, 208590, 120);
        }

        /// <summary>
        /// Reads 124 bytes, offsets 205808 through 205931. It starts on the byte after
        /// DecodeText140's range ends.
        /// </summary>
        internal static string DecodeText278()
        {
            return TextEncoding.GetString(Blob, 205808, 124);
        }

        internal static string DecodeText279()
        {
            return TextEncoding.GetString(Blob, 202736, 84);
        }

        internal static string DecodeText280()
        {
            return TextEncoding.GetString(Blob, 200592, 120);
        }

        /// <summary>
        /// Reads 106 bytes, offsets 196498 through 196603. Its end meets the start of DecodeText010
        /// at 196604.
        /// </summary>
        internal static string DecodeText281()
        {
            return TextEncoding.GetString(Blob, 196498, 106);
        }

        internal static string DecodeText282()
        {
            return TextEncoding.GetString(Blob, 175212, 100);
        }

        internal static string DecodeText283()
        {
            return TextEncoding.GetString(Blob, 200050, 164);
        }

        internal static string DecodeText284()
        {
            return TextEncoding.GetString(Blob, 165626, 32);
        }

        /// <summary>
        /// Reads 18708 bytes, offsets 175474 through 194181. This is the largest slice by far, so
        /// one call decodes all of it at once. DecodeText106's range falls inside it.
        /// </summary>
        internal static string DecodeText285()
        {
            return TextEncoding.GetString(Blob, 175474, 18708);
        }

        internal static string DecodeText286()
        {
            return TextEncoding.GetString(Blob, 1646, 2);
        }

        internal static string DecodeText287()
        {
            return TextEncoding.GetString(Blob, 11516, 36);
        }

        internal static string DecodeText288()
        {
            return TextEncoding.GetString(Blob, 22094, 62);
        }

        internal static string DecodeText289()
        {
            return TextEncoding.GetString(Blob, 12634, 36);
        }

        internal static string DecodeText290()
        {
            return TextEncoding.GetString(Blob, 17456, 40);
        }

        internal static string DecodeText291()
        {
            return TextEncoding.GetString(Blob, 27498, 52);
        }

        /// <summary>
        /// Reads 74 bytes, offsets 14522 through 14595. DecodeText181 starts at 14596, directly
        /// after.
        /// </summary>
        internal static string DecodeText292()
        {
            return TextEncoding.GetString(Blob, 14522, 74);
        }

        internal static string DecodeText293()
        {
            return TextEncoding.GetString(Blob, 14748, 40);
        }

        internal static string DecodeText294()
        {
            return TextEncoding.GetString(Blob, 19124, 16);
        }

        internal static string DecodeText295()
        {
            return TextEncoding.GetString(Blob, 52852, 22);
        }

        internal static string DecodeText296()
        {
            return TextEncoding.GetString(Blob, 42340, 20);
        }

        internal static string DecodeText297()
        {
            return TextEncoding.GetString(Blob, 52852, 14);
        }

        internal static string DecodeText298()
        {
            return TextEncoding.GetString(Blob, 20444, 20);
        }

        internal static string DecodeText299()
        {
            return TextEncoding.GetString(Blob, 25118, 48);
        }

        internal static string DecodeText300()
        {
            return TextEncoding.GetString(Blob, 23086, 22);
        }

        internal static string DecodeText301()
        {
            return TextEncoding.GetString(Blob, 44930, 70);
        }

        internal static string DecodeText302()
        {
            return TextEncoding.GetString(Blob, 38416, 12);
        }

        /// <summary>
        /// Reads 12 bytes, offsets 26246 through 26257. DecodeText417 begins on the next byte,
        /// 26258.
        /// </summary>
        internal static string DecodeText303()
        {
            return TextEncoding.GetString(Blob, 26246, 12);
        }

        internal static string DecodeText304()
        {
            return TextEncoding.GetString(Blob, 25688, 12);
        }

        internal static string DecodeText305()
        {
            return TextEncoding.GetString(Blob, 29698, 20);
        }

        internal static string DecodeText306()
        {
            return TextEncoding.GetString(Blob, 29332, 14);
        }

        internal static string DecodeText307()
        {
            return TextEncoding.GetString(Blob, 29136, 30);
        }

        internal static string DecodeText308()
        {
            return TextEncoding.GetString(Blob, 30380, 24);
        }

        internal static string DecodeText309()
        {
            return TextEncoding.GetString(Blob, 31570, 28);
        }

        internal static string DecodeText310()
        {
            return TextEncoding.GetString(Blob, 45444, 32);
        }

        internal static string DecodeText311()
        {
            return TextEncoding.GetString(Blob, 32978, 54);
        }

        internal static string DecodeText312()
        {
            return TextEncoding.GetString(Blob, 34924, 18);
        }

        internal static string DecodeText313()
        {
            return TextEncoding.GetString(Blob, 35300, 22);
        }

        internal static string DecodeText314()
        {
            return TextEncoding.GetString(Blob, 48282, 26);
        }

        /// <summary>
        /// Reads 174 bytes, offsets 72514 through 72687. DecodeText247's range (72376 to 72445)
        /// lies below it.
        /// </summary>
        internal static string DecodeText315()
        {
            return TextEncoding.GetString(Blob, 72514, 174);
        }

        internal static string DecodeText316()
        {
            return TextEncoding.GetString(Blob, 42416, 138);
        }

        internal static string DecodeText317()
        {
            return TextEncoding.GetString(Blob, 38672, 26);
        }

        internal static string DecodeText318()
        {
            return TextEncoding.GetString(Blob, 37738, 26);
        }

        internal static string DecodeText319()
        {
            return TextEncoding.GetString(Blob, 64304, 36);
        }

        internal static string DecodeText320()
        {
            return TextEncoding.GetString(Blob, 62922, 38);
        }

        internal static string DecodeText321()
        {
            return TextEncoding.GetString(Blob, 61414, 56);
        }

        internal static string DecodeText322()
        {
            return TextEncoding.GetString(Blob, 65874, 36);
        }

        internal static string DecodeText323()
        {
            return TextEncoding.GetString(Blob, 65140, 34);
        }

        /// <summary>
        /// Reads 84 bytes, offsets 68830 through 68913. These directly follow DecodeText058's two
        /// bytes.
        /// </summary>
        internal static string DecodeText324()
        {
            return TextEncoding.GetString(Blob, 68830, 84);
        }

        internal static string DecodeText325()
        {
            return TextEncoding.GetString(Blob, 11606, 4);
        }

        internal static string DecodeText326()
        {
            return TextEncoding.GetString(Blob, 141740, 42);
        }

        internal static string DecodeText327()
        {
            return TextEncoding.GetString(Blob, 71814, 32);
        }

        /// <summary>
        /// Reads 10 bytes, offsets 28234 through 28243. DecodeText329 reads 12 bytes from 28232,
        /// two bytes earlier, and ends on the same byte.
        /// </summary>
        internal static string DecodeText328()
        {
            return TextEncoding.GetString(Blob, 28234, 10);
        }

        /// <summary>
        /// Reads 12 bytes, offsets 28232 through 28243. The last ten of them are DecodeText328's
        /// range.
        /// </summary>
        internal static string DecodeText329()
        {
            return TextEncoding.GetString(Blob, 28232, 12);
        }

        internal static string DecodeText330()
        {
            return TextEncoding.GetString(Blob, 73628, 58);
        }

        internal static string DecodeText331()
        {
            return TextEncoding.GetString(Blob, 27818, 18);
        }

        /// <summary>
        /// Reads 2 bytes, offsets 402 and 403. This is one of the two-byte slices near the front of
        /// Blob.
        /// </summary>
        internal static string DecodeText332()
        {
            return TextEncoding.GetString(Blob, 402, 2);
        }

        /// <summary>
        /// Reads the first two bytes of Blob, offsets 0 and 1. It is the only accessor whose slice
        /// starts at offset 0.
        /// </summary>
        internal static string DecodeText333()
        {
            return TextEncoding.GetString(Blob, 0, 2);
        }

        internal static string DecodeText334()
        {
            return TextEncoding.GetString(Blob, 76792, 62);
        }

        internal static string DecodeText335()
        {
            return TextEncoding.GetString(Blob, 98234, 106);
        }

        internal static string DecodeText336()
        {
            return TextEncoding.GetString(Blob, 83386, 74);
        }

        /// <summary>
        /// Reads 56 bytes from 89674, ending at 89729. DecodeText351 reads the first 48 bytes from
        /// the same offset.
        /// </summary>
        internal static string DecodeText337()
        {
            return TextEncoding.GetString(Blob, 89674, 56);
        }

        internal static string DecodeText338()
        {
            return TextEncoding.GetString(Blob, 31750, 16);
        }

        internal static string DecodeText339()
        {
            return TextEncoding.GetString(Blob, 91530, 52);
        }

        internal static string DecodeText340()
        {
            return TextEncoding.GetString(Blob, 50748, 14);
        }

        internal static string DecodeText341()
        {
            return TextEncoding.GetString(Blob, 94434, 16);
        }

        internal static string DecodeText342()
        {
            return TextEncoding.GetString(Blob, 108120, 40);
        }

        /// <summary>
        /// Reads 42 bytes from 92662, ending at 92703. DecodeText345 reads the first 34 of these
        /// bytes.
        /// </summary>
        internal static string DecodeText343()
        {
            return TextEncoding.GetString(Blob, 92662, 42);
        }

        /// <summary>
        /// Reads 142 bytes, offsets 98510 through 98651. DecodeText250 starts on the next byte.
        /// </summary>
        internal static string DecodeText344()
        {
            return TextEncoding.GetString(Blob, 98510, 142);
        }

        internal static string DecodeText345()
        {
            return TextEncoding.GetString(Blob, 92662, 34);
        }

        internal static string DecodeText346()
        {
            return TextEncoding.GetString(Blob, 147132, 92);
        }

        internal static string DecodeText347()
        {
            return TextEncoding.GetString(Blob, 117388, 42);
        }

        internal static string DecodeText348()
        {
            return TextEncoding.GetString(Blob, 115816, 116);
        }

        internal static string DecodeText349()
        {
            return TextEncoding.GetString(Blob, 113272, 96);
        }

        /// <summary>
        /// Reads 150 bytes, offsets 109858 through 110007. It starts immediately after
        /// DecodeText041's 64 bytes.
        /// </summary>
        internal static string DecodeText350()
        {
            return TextEncoding.GetString(Blob, 109858, 150);
        }

        /// <summary>
        /// Reads 48 bytes from 89674, ending at 89721. All of them lie inside DecodeText337's
        /// range.
        /// </summary>
        internal static string DecodeText351()
        {
            return TextEncoding.GetString(Blob, 89674, 48);
        }

        internal static string DecodeText352()
        {
            return TextEncoding.GetString(Blob, 104840, 92);
        }

        internal static string DecodeText353()
        {
            return TextEncoding.GetString(Blob, 100866, 74);
        }

        internal static string DecodeText354()
        {
            return TextEncoding.GetString(Blob, 121770, 48);
        }

        internal static string DecodeText355()
        {
            return TextEncoding.GetString(Blob, 132154, 42);
        }

        internal static string DecodeText356()
        {
            return TextEncoding.GetString(Blob, 124404, 28);
        }

        internal static string DecodeText357()
        {
            return TextEncoding.GetString(Blob, 21544, 24);
        }

        internal static string DecodeText358()
        {
            return TextEncoding.GetString(Blob, 137500, 70);
        }

        /// <summary>
        /// Reads 22 bytes, offsets 149330 through 149351. This starts on the byte right after
        /// DecodeText383's 310-byte range ends.
        /// </summary>
        internal static string DecodeText359()
        {
            return TextEncoding.GetString(Blob, 149330, 22);
        }

        internal static string DecodeText360()
        {
            return TextEncoding.GetString(Blob, 133780, 46);
        }

        internal static string DecodeText361()
        {
            return TextEncoding.GetString(Blob, 150, 2);
        }

        internal static string DecodeText362()
        {
            return TextEncoding.GetString(Blob, 123888, 14);
        }

        internal static string DecodeText363()
        {
            return TextEncoding.GetString(Blob, 151388, 14);
        }

        internal static string DecodeText364()
        {
            return TextEncoding.GetString(Blob, 123054, 44);
        }

        internal static string DecodeText365()
        {
            return TextEncoding.GetString(Blob, 132760, 18);
        }

        /// <summary>
        /// Reads 40 bytes from 125834, ending at 125873. DecodeText371 reads 60 bytes from the same
        /// start, so this range is its first 40 bytes.
        /// </summary>
        internal static string DecodeText366()
        {
            return TextEncoding.GetString(Blob, 125834, 40);
        }

        internal static string DecodeText367()
        {
            return TextEncoding.GetString(Blob, 144586, 38);
        }

        internal static string DecodeText368()
        {
            return TextEncoding.GetString(Blob, 129174, 44);
        }

        internal static string DecodeText369()
        {
            return TextEncoding.GetString(Blob, 128210, 20);
        }

        internal static string DecodeText370()
        {
            return TextEncoding.GetString(Blob, 127690, 70);
        }

        /// <summary>
        /// Reads 60 bytes from 125834, ending at 125893. It extends DecodeText366's range by 20
        /// bytes.
        /// </summary>
        internal static string DecodeText371()
        {
            return TextEncoding.GetString(Blob, 125834, 60);
        }

        internal static string DecodeText372()
        {
            return TextEncoding.GetString(Blob, 138402, 30);
        }

        internal static string DecodeText373()
        {
            return TextEncoding.GetString(Blob, 139256, 28);
        }

        /// <summary>
        /// Reads 14 bytes, offsets 149290 through 149303, inside DecodeText383's range from 149020
        /// to 149329.
        /// </summary>
        internal static string DecodeText374()
        {
            return TextEncoding.GetString(Blob, 149290, 14);
        }

        /// <summary>
        /// Reads 12 bytes, offsets 149108 through 149119. This and the slices through DecodeText382
        /// (ending at 149279) all lie inside DecodeText383's range, with gaps between them.
        /// </summary>
        internal static string DecodeText375()
        {
            return TextEncoding.GetString(Blob, 149108, 12);
        }

        internal static string DecodeText376()
        {
            return TextEncoding.GetString(Blob, 149132, 10);
        }

        internal static string DecodeText377()
        {
            return TextEncoding.GetString(Blob, 149152, 14);
        }

        internal static string DecodeText378()
        {
            return TextEncoding.GetString(Blob, 149178, 10);
        }

        internal static string DecodeText379()
        {
            return TextEncoding.GetString(Blob, 149200, 14);
        }

        internal static string DecodeText380()
        {
            return TextEncoding.GetString(Blob, 149226, 8);
        }

        internal static string DecodeText381()
        {
            return TextEncoding.GetString(Blob, 149246, 12);
        }

        internal static string DecodeText382()
        {
            return TextEncoding.GetString(Blob, 149268, 12);
        }

        /// <summary>
        /// Reads 310 bytes, offsets 149020 through 149329. DecodeText374 through DecodeText382 each
        /// read a shorter range inside it, and DecodeText359 starts on the byte after its end.
        /// </summary>
        internal static string DecodeText383()
        {
            return TextEncoding.GetString(Blob, 149020, 310);
        }

        internal static string DecodeText384()
        {
            return TextEncoding.GetString(Blob, 140932, 22);
        }

        internal static string DecodeText385()
        {
            return TextEncoding.GetString(Blob, 140474, 22);
        }

        internal static string DecodeText386()
        {
            return TextEncoding.GetString(Blob, 161192, 40);
        }

        internal static string DecodeText387()
        {
            return TextEncoding.GetString(Blob, 75288, 18);
        }

        /// <summary>
        /// Reads 284 bytes, offsets 213374 through 213657. DecodeText151 starts 96 bytes after this
        /// range ends, at 213754.
        /// </summary>
        internal static string DecodeText388()
        {
            return TextEncoding.GetString(Blob, 213374, 284);
        }

        /// <summary>
        /// Reads 54 bytes from 159054, ending at 159107. DecodeText3962 reads the first 46 bytes
        /// from the same offset.
        /// </summary>
        internal static string DecodeText389()
        {
            return TextEncoding.GetString(Blob, 159054, 54);
        }

        internal static string DecodeText390()
        {
            return TextEncoding.GetString(Blob, 156732, 100);
        }

        internal static string DecodeText391()
        {
            return TextEncoding.GetString(Blob, 205506, 158);
        }

        internal static string DecodeText392()
        {
            return TextEncoding.GetString(Blob, 164778, 138);
        }

        internal static string DecodeText393()
        {
            return TextEncoding.GetString(Blob, 205000, 170);
        }

        internal static string DecodeText394()
        {
            return TextEncoding.GetString(Blob, 200956, 30);
        }

        internal static string DecodeText395()
        {
            return TextEncoding.GetString(Blob, 199908, 18);
        }

        /// <summary>
        /// Reads 46 bytes from 159054, ending at 159099. All of them are shared with DecodeText389.
        /// </summary>
        internal static string DecodeText3962()
        {
            return TextEncoding.GetString(Blob, 159054, 46);
        }

        /// <summary>
        /// Reads 202 bytes, offsets 225236 through 225437. DecodeText267 follows at 225646.
        /// </summary>
        internal static string DecodeText397()
        {
            return TextEncoding.GetString(Blob, 225236, 202);
        }

        internal static string DecodeText398()
        {
            return TextEncoding.GetString(Blob, 214990, 80);
        }

        internal static string DecodeText399()
        {
            return TextEncoding.GetString(Blob, 212782, 100);
        }

        /// <summary>
        /// Reads 2 bytes, offsets 540 and 541. DecodeText145 starts 86 bytes later, at 628.
        /// </summary>
        internal static string DecodeText400()
        {
            return TextEncoding.GetString(Blob, 540, 2);
        }

        internal static string DecodeText401()
        {
            return TextEncoding.GetString(Blob, 210260, 28);
        }

        internal static string DecodeText402()
        {
            return TextEncoding.GetString(Blob, 215902, 28);
        }

        internal static string DecodeText403()
        {
            return TextEncoding.GetString(Blob, 15226, 6);
        }

        internal static string DecodeText404()
        {
            return TextEncoding.GetString(Blob, 2150, 4);
        }

        internal static string DecodeText405()
        {
            return TextEncoding.GetString(Blob, 216818, 30);
        }

        internal static string DecodeText406()
        {
            return TextEncoding.GetString(Blob, 237778, 8);
        }

        /// <summary>
        /// Reads 26 bytes, offsets 220114 through 220139. This ends one byte before DecodeText021's
        /// range begins at 220140.
        /// </summary>
        internal static string DecodeText407()
        {
            return TextEncoding.GetString(Blob, 220114, 26);
        }

        internal static string DecodeText408()
        {
            return TextEncoding.GetString(Blob, 219350, 50);
        }

        /// <summary>
        /// Reads 2 bytes, offsets 18378 and 18379. Both lie inside DecodeText172's 688-byte range.
        /// </summary>
        internal static string DecodeText409()
        {
            return TextEncoding.GetString(Blob, 18378, 2);
        }

        internal static string DecodeText410()
        {
            return TextEncoding.GetString(Blob, 221450, 34);
        }

        /// <summary>
        /// Reads 20 bytes, offsets 125120 through 125139. DecodeText366 and DecodeText371 start
        /// later, at 125834.
        /// </summary>
        internal static string DecodeText411()
        {
            return TextEncoding.GetString(Blob, 125120, 20);
        }

        internal static string DecodeText412()
        {
            return TextEncoding.GetString(Blob, 16408, 12);
        }

        internal static string DecodeText413()
        {
            return TextEncoding.GetString(Blob, 221772, 26);
        }

        internal static string DecodeText414()
        {
            return TextEncoding.GetString(Blob, 31512, 22);
        }

        internal static string DecodeText415()
        {
            return TextEncoding.GetString(Blob, 38732, 10);
        }

        internal static string DecodeText416()
        {
            return TextEncoding.GetString(Blob, 6276, 28);
        }

        internal static string DecodeText417()
        {
            return TextEncoding.GetString(Blob, 26258, 18);
        }

        internal static string DecodeText418()
        {
            return TextEncoding.GetString(Blob, 38482, 24);
        }

        /// <summary>
        /// Reads 96 bytes, offsets 37360 through 37455. DecodeText318's range starts 282 bytes
        /// after this one ends, at 37738.
        /// </summary>
        internal static string DecodeText419()
        {
            return TextEncoding.GetString(Blob, 37360, 96);
        }
    }
}
