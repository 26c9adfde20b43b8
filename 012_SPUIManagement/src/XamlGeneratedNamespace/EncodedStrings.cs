/*
 * Returns fixed strings by decoding slices of one shared byte array. Each parameterless static
 * accessor passes Data, a constant start offset and a constant byte count to
 * TextEncoding.GetString and returns the result. Nothing is cached, so every call decodes again.
 * The two static readonly fields are the only shared state, and no accessor changes them. Many
 * slices overlap, share a start, or begin exactly where another ends, so one region of Data can
 * back several strings and any change to those bytes alters all of them. Counts are in bytes, not
 * characters.
 */
namespace XamlGeneratedNamespace {
    internal sealed partial class EncodedStrings {
        
        /// <summary>
        /// Must be at least offset + count bytes long for whichever accessor is called, or
        /// GetString throws ArgumentOutOfRangeException; for example, Text254 needs 57680 + 14 =
        /// 57694 bytes. A null array makes each accessor throw ArgumentNullException. readonly
        /// fixes only the reference, so writing an element would change every string whose slice
        /// covers it.
        /// </summary>
        internal static readonly byte[] Data;

        
        /// <summary>
        /// Applied to every slice, and a null value makes each accessor throw
        /// NullReferenceException. Because the counts are byte counts, how many characters come
        /// back depends on how many bytes this encoding uses per character. A slice that cuts
        /// through a multi-byte sequence is decoded by this encoding's fallback rules.
        /// </summary>
        internal static readonly System.Text.Encoding TextEncoding;

        
        /// <summary>
        /// Reads bytes 108 and 109. Like every accessor here it keeps no copy of the result, so
        /// each call runs the decoder again.
        /// </summary>
        internal static string Text001() {
            return TextEncoding.GetString(Data, 108, 2);
        }

        /// <summary>
        /// Spans bytes 10782 to 10821 (10782 + 40 - 1). Text034 lies inside it at 10784..10819, and
        /// Text293 begins at 10822, right after its last byte.
        /// </summary>
        internal static string Text002() {
            return TextEncoding.GetString(Data, 10782, 40);
        }

        internal static string Text003() {
            return TextEncoding.GetString(Data, 4238, 4);
        }

        /// <summary>
        /// Its bytes 3942..3943 are the last two of Text397 (3930 + 14 = 3944). Text294 begins at
        /// 3944, so the three spans share or abut one region.
        /// </summary>
        internal static string Text004() {
            return TextEncoding.GetString(Data, 3942, 2);
        }

        /// <summary>
        /// Starts at 42840, where Text272 ends (42820 + 20). Text272 in turn starts where Text202
        /// ends (42708 + 112 = 42820), so three accessors read the single run 42708..42843.
        /// </summary>
        internal static string Text005() {
            return TextEncoding.GetString(Data, 42840, 4);
        }

        internal static string Text006() {
            return TextEncoding.GetString(Data, 9260, 4);
        }

        internal static string Text007() {
            return TextEncoding.GetString(Data, 23496, 8);
        }

        /// <summary>
        /// Covers 4774..4863, which contains Text035's 4822..4833, so editing those bytes changes
        /// both strings.
        /// </summary>
        internal static string Text008() {
            return TextEncoding.GetString(Data, 4774, 90);
        }

        /// <summary>
        /// Ends at 43264 (43146 + 118), exactly where Text269 starts. No byte is shared, so the two
        /// decode independently.
        /// </summary>
        internal static string Text009() {
            return TextEncoding.GetString(Data, 43146, 118);
        }

        /// <summary>
        /// Its span 34310..34323 lies inside Text067's 34240..38111, so the same bytes also appear
        /// as a fragment of that longer string.
        /// </summary>
        internal static string Text010() {
            return TextEncoding.GetString(Data, 34310, 14);
        }

        internal static string Text011() {
            return TextEncoding.GetString(Data, 4104, 2);
        }

        /// <summary>
        /// Begins at 43398, right after Text415 (43362 + 36), which itself begins where Text280
        /// ends (43294 + 68 = 43362).
        /// </summary>
        internal static string Text012() {
            return TextEncoding.GetString(Data, 43398, 14);
        }

        internal static string Text013() {
            return TextEncoding.GetString(Data, 43852, 16);
        }

        internal static string Text014() {
            return TextEncoding.GetString(Data, 44190, 22);
        }

        /// <summary>
        /// Starts at 44860 = 44750 + 110, the end of Text364. The run continues back through
        /// Text420 (44546 + 204 = 44750), Text102 (44528 + 18 = 44546) and Text418 (44478 + 50 =
        /// 44528).
        /// </summary>
        internal static string Text015() {
            return TextEncoding.GetString(Data, 44860, 32);
        }

        /// <summary>
        /// Starts at 45596 = 45566 + 30, the end of Text161.
        /// </summary>
        internal static string Text016() {
            return TextEncoding.GetString(Data, 45596, 24);
        }

        /// <summary>
        /// Covers 49290..49383 and is followed without a gap by Text422 at 49384, Text075 at 49456,
        /// Text220 at 49472, Text080 at 49488 and Text316 at 49518. Text120 (49284 + 6) ends right
        /// where this span starts.
        /// </summary>
        internal static string Text017() {
            return TextEncoding.GetString(Data, 49290, 94);
        }

        /// <summary>
        /// Ends at 50502 (50408 + 94), where Text325 starts. Text217 then starts at 50538 = 50502 +
        /// 36.
        /// </summary>
        internal static string Text018() {
            return TextEncoding.GetString(Data, 50408, 94);
        }

        internal static string Text019() {
            return TextEncoding.GetString(Data, 57428, 14);
        }

        internal static string Text020() {
            return TextEncoding.GetString(Data, 4396, 70);
        }

        internal static string Text021() {
            return TextEncoding.GetString(Data, 3440, 70);
        }

        internal static string Text022() {
            return TextEncoding.GetString(Data, 202, 72);
        }

        /// <summary>
        /// Covers 57008..57079. Text319 ends at its start (56980 + 28), and Text258 begins at its
        /// end, 57080.
        /// </summary>
        internal static string Text023() {
            return TextEncoding.GetString(Data, 57008, 72);
        }

        /// <summary>
        /// Starts at 52328, the end of Text311 (52318 + 10).
        /// </summary>
        internal static string Text024() {
            return TextEncoding.GetString(Data, 52328, 70);
        }

        /// <summary>
        /// Covers 51368..51437 and sits inside a gapless run from 51246 to 51479. The run is
        /// formed, in order, by Text213, Text123, Text096, Text212, Text122, Text108, Text211, this
        /// span, Text368 and Text121.
        /// </summary>
        internal static string Text025() {
            return TextEncoding.GetString(Data, 51368, 70);
        }

        /// <summary>
        /// Starts at 6934 = 6918 + 16, the end of Text117. It ends at 7049, so Text300 at 7050
        /// follows directly.
        /// </summary>
        internal static string Text026() {
            return TextEncoding.GetString(Data, 6934, 116);
        }

        internal static string Text027() {
            return TextEncoding.GetString(Data, 8854, 116);
        }

        /// <summary>
        /// Spans 31762..31853. Text207 ends at its start (31678 + 84), and Text411 begins at its
        /// end, 31854.
        /// </summary>
        internal static string Text028() {
            return TextEncoding.GetString(Data, 31762, 92);
        }

        /// <summary>
        /// Last link of a gapless run: Text400 at 30502 (+110), Text335 at 30612 (+8), Text351 at
        /// 30620 (+34), Text166 at 30654 (+34), Text276 at 30688 (+56), Text347 at 30744 (+16),
        /// Text183 at 30760 (+18), then this span at 30778.
        /// </summary>
        internal static string Text029() {
            return TextEncoding.GetString(Data, 30778, 74);
        }

        /// <summary>
        /// Ends at 29748 (29638 + 110), where Text137 begins.
        /// </summary>
        internal static string Text030() {
            return TextEncoding.GetString(Data, 29638, 110);
        }

        /// <summary>
        /// Covers 10146..10239. Text410 (10198 + 42) ends at the same byte, so its bytes are this
        /// span's suffix, and Text398 begins at 10240.
        /// </summary>
        internal static string Text031() {
            return TextEncoding.GetString(Data, 10146, 94);
        }

        internal static string Text032() {
            return TextEncoding.GetString(Data, 45766, 32);
        }

        /// <summary>
        /// Its span 7182..7197 is the tail of Text381's 7166..7197, since both stop before 7198.
        /// </summary>
        internal static string Text033() {
            return TextEncoding.GetString(Data, 7182, 16);
        }

        /// <summary>
        /// Lies two bytes inside each end of Text002: 10784..10819 against 10782..10821.
        /// </summary>
        internal static string Text034() {
            return TextEncoding.GetString(Data, 10784, 36);
        }

        internal static string Text035() {
            return TextEncoding.GetString(Data, 4822, 12);
        }

        /// <summary>
        /// Same start as Text093 with half its length (2 of 4 bytes), so this result is decoded
        /// from a prefix of that accessor's bytes.
        /// </summary>
        internal static string Text036() {
            return TextEncoding.GetString(Data, 4746, 2);
        }

        /// <summary>
        /// Ends at 32204 (32188 + 16), where Text163 starts.
        /// </summary>
        internal static string Text037() {
            return TextEncoding.GetString(Data, 32188, 16);
        }

        /// <summary>
        /// Part of the run Text246 (33586 + 16), this span (33602 + 8), Text144 (33610 + 118) and
        /// Text425 (33728 + 136), which covers 33586..33863 without a gap.
        /// </summary>
        internal static string Text038() {
            return TextEncoding.GetString(Data, 33602, 8);
        }

        /// <summary>
        /// Starts at 33430 = 33410 + 20, the end of Text181.
        /// </summary>
        internal static string Text039() {
            return TextEncoding.GetString(Data, 33430, 8);
        }

        /// <summary>
        /// Text041 (33220 + 6) and Text243 (33226 + 18) lead up to this span's start at 33244, so
        /// the three read 33220..33249 back to back.
        /// </summary>
        internal static string Text040() {
            return TextEncoding.GetString(Data, 33244, 6);
        }

        internal static string Text041() {
            return TextEncoding.GetString(Data, 33220, 6);
        }

        internal static string Text042() {
            return TextEncoding.GetString(Data, 18, 2);
        }

        internal static string Text043() {
            return TextEncoding.GetString(Data, 196, 2);
        }

        internal static string Text044() {
            return TextEncoding.GetString(Data, 10, 2);
        }

        internal static string Text045() {
            return TextEncoding.GetString(Data, 62, 2);
        }

        internal static string Text046() {
            return TextEncoding.GetString(Data, 170, 2);
        }

        internal static string Text047() {
            return TextEncoding.GetString(Data, 2926, 2);
        }

        internal static string Text048() {
            return TextEncoding.GetString(Data, 22, 2);
        }

        internal static string Text049() {
            return TextEncoding.GetString(Data, 64, 2);
        }

        internal static string Text050() {
            return TextEncoding.GetString(Data, 28, 2);
        }

        /// <summary>
        /// Shares its start 29942 with Text053 and Text054, so the three decode nested prefixes of
        /// 4, 6 and 8 bytes.
        /// </summary>
        internal static string Text051() {
            return TextEncoding.GetString(Data, 29942, 6);
        }

        internal static string Text052() {
            return TextEncoding.GetString(Data, 44528, 12);
        }

        /// <summary>
        /// Ends at 29950 (29942 + 8), exactly where Text055 begins.
        /// </summary>
        internal static string Text053() {
            return TextEncoding.GetString(Data, 29942, 8);
        }

        internal static string Text054() {
            return TextEncoding.GetString(Data, 29942, 4);
        }

        /// <summary>
        /// Covers 29950..29953, inside Text366's 29936..29973, as do Text051, Text053, Text054 and
        /// Text057.
        /// </summary>
        internal static string Text055() {
            return TextEncoding.GetString(Data, 29950, 4);
        }

        /// <summary>
        /// Falls inside Text405's 2926..2971, as do Text047 at 2926 and Text061 at 2952.
        /// </summary>
        internal static string Text056() {
            return TextEncoding.GetString(Data, 2930, 4);
        }

        internal static string Text057() {
            return TextEncoding.GetString(Data, 29960, 4);
        }

        /// <summary>
        /// Starts at 32980 = 32972 + 8, the end of Text341, and is followed at 32984 by Text162.
        /// </summary>
        internal static string Text058() {
            return TextEncoding.GetString(Data, 32980, 4);
        }

        internal static string Text059() {
            return TextEncoding.GetString(Data, 10826, 4);
        }

        internal static string Text060() {
            return TextEncoding.GetString(Data, 4256, 4);
        }

        internal static string Text061() {
            return TextEncoding.GetString(Data, 2952, 4);
        }

        /// <summary>
        /// Starts at 32620, the end of Text172 (32602 + 18), which itself starts at the end of
        /// Text178 (32580 + 22).
        /// </summary>
        internal static string Text062() {
            return TextEncoding.GetString(Data, 32620, 6);
        }

        internal static string Text063() {
            return TextEncoding.GetString(Data, 29466, 4);
        }

        internal static string Text064() {
            return TextEncoding.GetString(Data, 92, 2);
        }

        internal static string Text065() {
            return TextEncoding.GetString(Data, 10398, 2);
        }

        /// <summary>
        /// Starts at 9534 = 9488 + 46, the end of Text296.
        /// </summary>
        internal static string Text066() {
            return TextEncoding.GetString(Data, 9534, 10);
        }

        /// <summary>
        /// The longest read here: 3872 bytes from 34240 through 38111. It begins where Text408 ends
        /// (34124 + 116), and Text416 begins at its end, 38112. The spans of Text010, Text068
        /// through Text072 and Text256 sit wholly inside it.
        /// </summary>
        internal static string Text067() {
            return TextEncoding.GetString(Data, 34240, 3872);
        }

        internal static string Text068() {
            return TextEncoding.GetString(Data, 35116, 16);
        }

        internal static string Text069() {
            return TextEncoding.GetString(Data, 35302, 14);
        }

        internal static string Text070() {
            return TextEncoding.GetString(Data, 37906, 18);
        }

        internal static string Text071() {
            return TextEncoding.GetString(Data, 35624, 20);
        }

        internal static string Text072() {
            return TextEncoding.GetString(Data, 36310, 18);
        }

        /// <summary>
        /// Covers 39652..39695. Text076 (39674 + 22) ends at the same place, so its bytes are this
        /// string's suffix.
        /// </summary>
        internal static string Text073() {
            return TextEncoding.GetString(Data, 39652, 44);
        }

        /// <summary>
        /// Part of the gapless run Text395 at 40240 (+6), this span at 40246 (+38), Text249 at
        /// 40284 (+108), Text148 at 40392 (+216) and Text275 at 40608 (+62), ending at 40669.
        /// </summary>
        internal static string Text074() {
            return TextEncoding.GetString(Data, 40246, 38);
        }

        internal static string Text075() {
            return TextEncoding.GetString(Data, 49456, 16);
        }

        internal static string Text076() {
            return TextEncoding.GetString(Data, 39674, 22);
        }

        /// <summary>
        /// Text077, Text265, Text414 and Text268 abut in that order: 42186 + 114 = 42300, 42300 +
        /// 118 = 42418, 42418 + 126 = 42544 and 42544 + 22 = 42566.
        /// </summary>
        internal static string Text077() {
            return TextEncoding.GetString(Data, 42186, 114);
        }

        /// <summary>
        /// Starts at 3960 = 3944 + 16, the end of Text294. It ends at 3993, so Text079 at 3994
        /// follows directly.
        /// </summary>
        internal static string Text078() {
            return TextEncoding.GetString(Data, 3960, 34);
        }

        internal static string Text079() {
            return TextEncoding.GetString(Data, 3994, 2);
        }

        internal static string Text080() {
            return TextEncoding.GetString(Data, 49488, 30);
        }

        /// <summary>
        /// Text081 through Text087 each read two bytes between offsets 298 and 333, and none of the
        /// seven pairs overlaps another. This pair at 326 and Text083's at 330 are two bytes apart.
        /// </summary>
        internal static string Text081() {
            return TextEncoding.GetString(Data, 326, 2);
        }

        internal static string Text082() {
            return TextEncoding.GetString(Data, 306, 2);
        }

        internal static string Text083() {
            return TextEncoding.GetString(Data, 330, 2);
        }

        internal static string Text084() {
            return TextEncoding.GetString(Data, 298, 2);
        }

        internal static string Text085() {
            return TextEncoding.GetString(Data, 314, 2);
        }

        internal static string Text086() {
            return TextEncoding.GetString(Data, 332, 2);
        }

        internal static string Text087() {
            return TextEncoding.GetString(Data, 320, 2);
        }

        /// <summary>
        /// Prefix of Text117: the same start, 6918, and 6 of its 16 bytes.
        /// </summary>
        internal static string Text088() {
            return TextEncoding.GetString(Data, 6918, 6);
        }

        internal static string Text089() {
            return TextEncoding.GetString(Data, 49256, 16);
        }

        internal static string Text090() {
            return TextEncoding.GetString(Data, 45724, 14);
        }

        internal static string Text091() {
            return TextEncoding.GetString(Data, 3586, 6);
        }

        /// <summary>
        /// Its span 42106..42115 is the tail of Text271's 42092..42115.
        /// </summary>
        internal static string Text092() {
            return TextEncoding.GetString(Data, 42106, 10);
        }

        internal static string Text093() {
            return TextEncoding.GetString(Data, 4746, 4);
        }

        /// <summary>
        /// Covers 45718..45737, and Text090 (45724 + 14) ends at the same byte. Text321 (45682 +
        /// 36) ends where this span starts.
        /// </summary>
        internal static string Text094() {
            return TextEncoding.GetString(Data, 45718, 20);
        }

        internal static string Text095() {
            return TextEncoding.GetString(Data, 3600, 8);
        }

        internal static string Text096() {
            return TextEncoding.GetString(Data, 51270, 12);
        }

        /// <summary>
        /// Last of the run Text318 at 45340 (+32), Text282 at 45372 (+10), Text419 at 45382 (+48)
        /// and this span at 45430.
        /// </summary>
        internal static string Text097() {
            return TextEncoding.GetString(Data, 45430, 8);
        }

        /// <summary>
        /// Same start, 3586, as Text091 but two bytes longer, so it runs through 3593. That puts
        /// its last two bytes inside Text103's 3592..3599, and the two overlap.
        /// </summary>
        internal static string Text098() {
            return TextEncoding.GetString(Data, 3586, 8);
        }

        /// <summary>
        /// Ends at 45278 (45256 + 22), where Text417 starts.
        /// </summary>
        internal static string Text099() {
            return TextEncoding.GetString(Data, 45256, 22);
        }

        internal static string Text100() {
            return TextEncoding.GetString(Data, 4056, 8);
        }

        internal static string Text101() {
            return TextEncoding.GetString(Data, 136, 2);
        }

        /// <summary>
        /// Extends Text052 (same start 44528, 12 bytes) by 6 more bytes, up to 44545.
        /// </summary>
        internal static string Text102() {
            return TextEncoding.GetString(Data, 44528, 18);
        }

        internal static string Text103() {
            return TextEncoding.GetString(Data, 3592, 8);
        }

        internal static string Text104() {
            return TextEncoding.GetString(Data, 49750, 42);
        }

        internal static string Text105() {
            return TextEncoding.GetString(Data, 43450, 34);
        }

        internal static string Text106() {
            return TextEncoding.GetString(Data, 42892, 26);
        }

        internal static string Text107() {
            return TextEncoding.GetString(Data, 29974, 32);
        }

        internal static string Text108() {
            return TextEncoding.GetString(Data, 51306, 52);
        }

        /// <summary>
        /// Tail of the run Text219 at 49944 (+16), Text151 at 49960 (+52), Text231 at 50012 (+40)
        /// and this span at 50052, ending at 50091.
        /// </summary>
        internal static string Text109() {
            return TextEncoding.GetString(Data, 50052, 40);
        }

        internal static string Text110() {
            return TextEncoding.GetString(Data, 4132, 2);
        }

        internal static string Text111() {
            return TextEncoding.GetString(Data, 10356, 42);
        }

        internal static string Text112() {
            return TextEncoding.GetString(Data, 23802, 10);
        }

        internal static string Text113() {
            return TextEncoding.GetString(Data, 8158, 12);
        }

        /// <summary>
        /// Starts at 8072, the end of Text379 (8052 + 20), and ends at 8085. Text337 and Text344
        /// both start at 8086 and so follow directly.
        /// </summary>
        internal static string Text114() {
            return TextEncoding.GetString(Data, 8072, 14);
        }

        internal static string Text115() {
            return TextEncoding.GetString(Data, 23090, 8);
        }

        /// <summary>
        /// Starts at 7464 = 7406 + 58, the end of Text233.
        /// </summary>
        internal static string Text116() {
            return TextEncoding.GetString(Data, 7464, 34);
        }

        internal static string Text117() {
            return TextEncoding.GetString(Data, 6918, 16);
        }

        /// <summary>
        /// Ends at 6492 (6474 + 18), where Text371 starts.
        /// </summary>
        internal static string Text118() {
            return TextEncoding.GetString(Data, 6474, 18);
        }

        internal static string Text119() {
            return TextEncoding.GetString(Data, 51704, 12);
        }

        /// <summary>
        /// Sits in the run Text089 at 49256 (+16), Text288 at 49272 (+12), this span at 49284 (+6)
        /// and Text017 at 49290.
        /// </summary>
        internal static string Text120() {
            return TextEncoding.GetString(Data, 49284, 6);
        }

        internal static string Text121() {
            return TextEncoding.GetString(Data, 51468, 12);
        }

        internal static string Text122() {
            return TextEncoding.GetString(Data, 51292, 14);
        }

        internal static string Text123() {
            return TextEncoding.GetString(Data, 51252, 18);
        }

        internal static string Text124() {
            return TextEncoding.GetString(Data, 57376, 16);
        }

        internal static string Text125() {
            return TextEncoding.GetString(Data, 50628, 12);
        }

        internal static string Text126() {
            return TextEncoding.GetString(Data, 50348, 16);
        }

        internal static string Text127() {
            return TextEncoding.GetString(Data, 50588, 40);
        }

        internal static string Text128() {
            return TextEncoding.GetString(Data, 52708, 72);
        }

        internal static string Text129() {
            return TextEncoding.GetString(Data, 56932, 48);
        }

        internal static string Text130() {
            return TextEncoding.GetString(Data, 124, 70);
        }

        internal static string Text131() {
            return TextEncoding.GetString(Data, 4624, 68);
        }

        internal static string Text132() {
            return TextEncoding.GetString(Data, 3548, 82);
        }

        /// <summary>
        /// Text372 (6188 + 38) ends where this span starts, and Text302 starts at its end, 6292.
        /// </summary>
        internal static string Text133() {
            return TextEncoding.GetString(Data, 6226, 66);
        }

        /// <summary>
        /// Part of the run Text187 at 9070 (+4), Text297 at 9074 (+22), this span at 9096 (+52) and
        /// Text235 at 9148 (+26).
        /// </summary>
        internal static string Text134() {
            return TextEncoding.GetString(Data, 9096, 52);
        }

        /// <summary>
        /// Text322 (9428 + 40) ends at its start, and Text296 begins at its end, 9488.
        /// </summary>
        internal static string Text135() {
            return TextEncoding.GetString(Data, 9468, 20);
        }

        /// <summary>
        /// Covers 9250..9265, which contains Text006's 9260..9263.
        /// </summary>
        internal static string Text136() {
            return TextEncoding.GetString(Data, 9250, 16);
        }

        internal static string Text137() {
            return TextEncoding.GetString(Data, 29748, 8);
        }

        /// <summary>
        /// Starts at 23098 = 23090 + 8, the end of Text115.
        /// </summary>
        internal static string Text138() {
            return TextEncoding.GetString(Data, 23098, 58);
        }

        /// <summary>
        /// These are the first 12 of the 28 bytes that Text165 reads from 29332. Text195 (29288 +
        /// 44) ends right at that offset.
        /// </summary>
        internal static string Text139() {
            return TextEncoding.GetString(Data, 29332, 12);
        }

        internal static string Text140() {
            return TextEncoding.GetString(Data, 32430, 100);
        }

        internal static string Text141() {
            return TextEncoding.GetString(Data, 30300, 110);
        }

        /// <summary>
        /// Contains Text362 as an 8-byte prefix and ends at 23802, where Text112 starts. Text169
        /// follows at 23812 = 23802 + 10.
        /// </summary>
        internal static string Text142() {
            return TextEncoding.GetString(Data, 23764, 38);
        }

        internal static string Text143() {
            return TextEncoding.GetString(Data, 3654, 46);
        }

        internal static string Text144() {
            return TextEncoding.GetString(Data, 33610, 118);
        }

        /// <summary>
        /// Reads 364 bytes, 5280..5643, enclosing Text147's two bytes at 5602.
        /// </summary>
        internal static string Text145() {
            return TextEncoding.GetString(Data, 5280, 364);
        }

        internal static string Text146() {
            return TextEncoding.GetString(Data, 40962, 32);
        }

        internal static string Text147() {
            return TextEncoding.GetString(Data, 5602, 2);
        }

        /// <summary>
        /// Reads 216 bytes, from 40392 to 40607. Text249 ends at its start (40284 + 108), and
        /// Text275 starts at 40608.
        /// </summary>
        internal static string Text148() {
            return TextEncoding.GetString(Data, 40392, 216);
        }

        internal static string Text149() {
            return TextEncoding.GetString(Data, 57568, 58);
        }

        internal static string Text150() {
            return TextEncoding.GetString(Data, 50364, 26);
        }

        internal static string Text151() {
            return TextEncoding.GetString(Data, 49960, 52);
        }

        internal static string Text152() {
            return TextEncoding.GetString(Data, 53142, 32);
        }

        internal static string Text153() {
            return TextEncoding.GetString(Data, 50326, 22);
        }

        /// <summary>
        /// Starts at 52048 = 51976 + 72, the end of Text328.
        /// </summary>
        internal static string Text154() {
            return TextEncoding.GetString(Data, 52048, 134);
        }

        internal static string Text155() {
            return TextEncoding.GetString(Data, 44030, 16);
        }

        internal static string Text156() {
            return TextEncoding.GetString(Data, 5662, 170);
        }

        /// <summary>
        /// Covers 2568..2679 and encloses Text340's 2646..2665.
        /// </summary>
        internal static string Text157() {
            return TextEncoding.GetString(Data, 2568, 112);
        }

        internal static string Text158() {
            return TextEncoding.GetString(Data, 29138, 22);
        }

        internal static string Text159() {
            return TextEncoding.GetString(Data, 7798, 100);
        }

        /// <summary>
        /// Ends at 10108 (9984 + 124), where Text295 starts.
        /// </summary>
        internal static string Text160() {
            return TextEncoding.GetString(Data, 9984, 124);
        }

        internal static string Text161() {
            return TextEncoding.GetString(Data, 45566, 30);
        }

        internal static string Text162() {
            return TextEncoding.GetString(Data, 32984, 40);
        }

        internal static string Text163() {
            return TextEncoding.GetString(Data, 32204, 26);
        }

        internal static string Text164() {
            return TextEncoding.GetString(Data, 7626, 14);
        }

        internal static string Text165() {
            return TextEncoding.GetString(Data, 29332, 28);
        }

        internal static string Text166() {
            return TextEncoding.GetString(Data, 30654, 34);
        }

        internal static string Text167() {
            return TextEncoding.GetString(Data, 30174, 34);
        }

        /// <summary>
        /// Starts at 28978, the end of Text315 (28944 + 34).
        /// </summary>
        internal static string Text168() {
            return TextEncoding.GetString(Data, 28978, 28);
        }

        internal static string Text169() {
            return TextEncoding.GetString(Data, 23812, 84);
        }

        internal static string Text170() {
            return TextEncoding.GetString(Data, 6438, 10);
        }

        internal static string Text171() {
            return TextEncoding.GetString(Data, 49120, 8);
        }

        internal static string Text172() {
            return TextEncoding.GetString(Data, 32602, 18);
        }

        internal static string Text173() {
            return TextEncoding.GetString(Data, 51862, 14);
        }

        internal static string Text174() {
            return TextEncoding.GetString(Data, 30438, 14);
        }

        /// <summary>
        /// Ends at 38344, where Text424 starts. Before it, Text416, Text313 and Text201 read
        /// 38112..38171 with no gap.
        /// </summary>
        internal static string Text175() {
            return TextEncoding.GetString(Data, 38230, 114);
        }

        internal static string Text176() {
            return TextEncoding.GetString(Data, 3376, 2);
        }

        internal static string Text177() {
            return TextEncoding.GetString(Data, 32882, 14);
        }

        internal static string Text178() {
            return TextEncoding.GetString(Data, 32580, 22);
        }

        /// <summary>
        /// Starts at 31942 = 31912 + 30, the end of Text401.
        /// </summary>
        internal static string Text179() {
            return TextEncoding.GetString(Data, 31942, 22);
        }

        /// <summary>
        /// Starts at 39564 = 39438 + 126, the end of Text409.
        /// </summary>
        internal static string Text180() {
            return TextEncoding.GetString(Data, 39564, 50);
        }

        internal static string Text181() {
            return TextEncoding.GetString(Data, 33410, 20);
        }

        internal static string Text182() {
            return TextEncoding.GetString(Data, 30422, 16);
        }

        internal static string Text183() {
            return TextEncoding.GetString(Data, 30760, 18);
        }

        /// <summary>
        /// Text110, Text185 and this accessor read two bytes each at 4132, 4136 and 4140. That
        /// leaves two bytes between each pair that none of the three covers.
        /// </summary>
        internal static string Text184() {
            return TextEncoding.GetString(Data, 4140, 2);
        }

        internal static string Text185() {
            return TextEncoding.GetString(Data, 4136, 2);
        }

        internal static string Text186() {
            return TextEncoding.GetString(Data, 29080, 4);
        }

        internal static string Text187() {
            return TextEncoding.GetString(Data, 9070, 4);
        }

        internal static string Text188() {
            return TextEncoding.GetString(Data, 8826, 2);
        }

        /// <summary>
        /// Part of a run from 8512: Text377 (+24), Text363 at 8536 (+18), Text298 at 8554 (+32),
        /// this span at 8586 (+4), then Text236 and Text245, which both start at 8590.
        /// </summary>
        internal static string Text189() {
            return TextEncoding.GetString(Data, 8586, 4);
        }

        /// <summary>
        /// Ends at 6746, where Text301 starts. Text312 (6762 + 10) is the last 10 bytes of Text301,
        /// and Text289 starts at 6772, right after both.
        /// </summary>
        internal static string Text190() {
            return TextEncoding.GetString(Data, 6736, 10);
        }

        internal static string Text191() {
            return TextEncoding.GetString(Data, 38564, 16);
        }

        /// <summary>
        /// Leads the run Text192 at 34080 (+30), Text247 at 34110 (+14) and Text408 at 34124 (+116)
        /// into Text067 at 34240.
        /// </summary>
        internal static string Text192() {
            return TextEncoding.GetString(Data, 34080, 30);
        }

        /// <summary>
        /// Starts at 39022, where Text385, Text386 and Text392 all end, and ends at 39048, where
        /// Text391 begins.
        /// </summary>
        internal static string Text193() {
            return TextEncoding.GetString(Data, 39022, 26);
        }

        internal static string Text194() {
            return TextEncoding.GetString(Data, 10594, 100);
        }

        internal static string Text195() {
            return TextEncoding.GetString(Data, 29288, 44);
        }

        internal static string Text196() {
            return TextEncoding.GetString(Data, 52596, 80);
        }

        internal static string Text197() {
            return TextEncoding.GetString(Data, 3362, 2);
        }

        /// <summary>
        /// Part of the run Text346 at 40718 (+24), Text394 at 40742 (+10), this span at 40752 (+18)
        /// and Text393 at 40770 (+8), ending at 40777.
        /// </summary>
        internal static string Text198() {
            return TextEncoding.GetString(Data, 40752, 18);
        }

        internal static string Text199() {
            return TextEncoding.GetString(Data, 39234, 52);
        }

        /// <summary>
        /// Same start, 274, as Text361, so its 8 bytes are the prefix of that 20-byte read. Both
        /// begin where Text022 ends (202 + 72).
        /// </summary>
        internal static string Text200() {
            return TextEncoding.GetString(Data, 274, 8);
        }

        internal static string Text201() {
            return TextEncoding.GetString(Data, 38160, 12);
        }

        internal static string Text202() {
            return TextEncoding.GetString(Data, 42708, 112);
        }

        internal static string Text203() {
            return TextEncoding.GetString(Data, 44354, 108);
        }

        /// <summary>
        /// Part of the run Text320 at 46078 (+18), Text208 at 46096 (+126), this span at 46222
        /// (+12) and Text404 at 46234 (+28), ending at 46261.
        /// </summary>
        internal static string Text204() {
            return TextEncoding.GetString(Data, 46222, 12);
        }

        internal static string Text205() {
            return TextEncoding.GetString(Data, 340, 2);
        }

        /// <summary>
        /// Ends at 32812 (32756 + 56), where Text406 begins.
        /// </summary>
        internal static string Text206() {
            return TextEncoding.GetString(Data, 32756, 56);
        }

        internal static string Text207() {
            return TextEncoding.GetString(Data, 31678, 84);
        }

        internal static string Text208() {
            return TextEncoding.GetString(Data, 46096, 126);
        }

        internal static string Text209() {
            return TextEncoding.GetString(Data, 51810, 14);
        }

        internal static string Text210() {
            return TextEncoding.GetString(Data, 49228, 18);
        }

        internal static string Text211() {
            return TextEncoding.GetString(Data, 51358, 10);
        }

        internal static string Text212() {
            return TextEncoding.GetString(Data, 51282, 10);
        }

        internal static string Text213() {
            return TextEncoding.GetString(Data, 51246, 6);
        }

        /// <summary>
        /// Sits exactly between Text329 (51032 + 36 = 51068) and Text324, which starts at 51076 =
        /// 51068 + 8.
        /// </summary>
        internal static string Text214() {
            return TextEncoding.GetString(Data, 51068, 8);
        }

        internal static string Text215() {
            return TextEncoding.GetString(Data, 50988, 8);
        }

        internal static string Text216() {
            return TextEncoding.GetString(Data, 50952, 12);
        }

        internal static string Text217() {
            return TextEncoding.GetString(Data, 50538, 18);
        }

        internal static string Text218() {
            return TextEncoding.GetString(Data, 50164, 14);
        }

        internal static string Text219() {
            return TextEncoding.GetString(Data, 49944, 16);
        }

        internal static string Text220() {
            return TextEncoding.GetString(Data, 49472, 16);
        }

        internal static string Text221() {
            return TextEncoding.GetString(Data, 51608, 16);
        }

        internal static string Text222() {
            return TextEncoding.GetString(Data, 56766, 100);
        }

        /// <summary>
        /// Shares its start, 2760, with Text242 but reads 48 bytes to that accessor's 46. Text250
        /// (2750 + 10) ends at 2760.
        /// </summary>
        internal static string Text223() {
            return TextEncoding.GetString(Data, 2760, 48);
        }

        /// <summary>
        /// Text396 is its first 2 bytes. Text306 starts at its end (3144 + 22 = 3166), and Text279
        /// starts at 3166 + 38 = 3204.
        /// </summary>
        internal static string Text224() {
            return TextEncoding.GetString(Data, 3144, 22);
        }

        internal static string Text225() {
            return TextEncoding.GetString(Data, 28874, 50);
        }

        internal static string Text226() {
            return TextEncoding.GetString(Data, 5882, 2);
        }

        /// <summary>
        /// Starts two bytes after Text241 (23312) and ends with it at 23346, where Text255 begins.
        /// Text356 and Text291 lead up to 23312 from 23268.
        /// </summary>
        internal static string Text227() {
            return TextEncoding.GetString(Data, 23314, 32);
        }

        internal static string Text228() {
            return TextEncoding.GetString(Data, 17640, 26);
        }

        internal static string Text229() {
            return TextEncoding.GetString(Data, 10416, 22);
        }

        internal static string Text230() {
            return TextEncoding.GetString(Data, 5092, 114);
        }

        internal static string Text231() {
            return TextEncoding.GetString(Data, 50012, 40);
        }

        /// <summary>
        /// Starts at 8254, the end of Text378, which starts at the end of Text299 (8204 + 32 =
        /// 8236).
        /// </summary>
        internal static string Text232() {
            return TextEncoding.GetString(Data, 8254, 54);
        }

        internal static string Text233() {
            return TextEncoding.GetString(Data, 7406, 58);
        }

        internal static string Text234() {
            return TextEncoding.GetString(Data, 6338, 62);
        }

        internal static string Text235() {
            return TextEncoding.GetString(Data, 9148, 26);
        }

        internal static string Text236() {
            return TextEncoding.GetString(Data, 8590, 30);
        }

        internal static string Text237() {
            return TextEncoding.GetString(Data, 32932, 34);
        }

        internal static string Text238() {
            return TextEncoding.GetString(Data, 9378, 22);
        }

        internal static string Text239() {
            return TextEncoding.GetString(Data, 7148, 4);
        }

        internal static string Text240() {
            return TextEncoding.GetString(Data, 29786, 56);
        }

        internal static string Text241() {
            return TextEncoding.GetString(Data, 23312, 34);
        }

        internal static string Text242() {
            return TextEncoding.GetString(Data, 2760, 46);
        }

        internal static string Text243() {
            return TextEncoding.GetString(Data, 33226, 18);
        }

        internal static string Text244() {
            return TextEncoding.GetString(Data, 32530, 22);
        }

        internal static string Text245() {
            return TextEncoding.GetString(Data, 8590, 12);
        }

        internal static string Text246() {
            return TextEncoding.GetString(Data, 33586, 16);
        }

        internal static string Text247() {
            return TextEncoding.GetString(Data, 34110, 14);
        }

        internal static string Text248() {
            return TextEncoding.GetString(Data, 39098, 104);
        }

        internal static string Text249() {
            return TextEncoding.GetString(Data, 40284, 108);
        }

        internal static string Text250() {
            return TextEncoding.GetString(Data, 2750, 10);
        }

        /// <summary>
        /// Ends at 2494 (2486 + 8), where Text307 starts. Text308 (2516 + 16) overlaps Text307's
        /// last 14 bytes and runs two bytes past its end at 2530.
        /// </summary>
        internal static string Text251() {
            return TextEncoding.GetString(Data, 2486, 8);
        }

        internal static string Text252() {
            return TextEncoding.GetString(Data, 194, 8);
        }

        /// <summary>
        /// Opens the run Text253 at 118 (+6), Text130 at 124 (+70), Text252 at 194 (+8), Text022 at
        /// 202 (+72), then Text200 and Text361 at 274. Text043 at 196 lies inside Text252.
        /// </summary>
        internal static string Text253() {
            return TextEncoding.GetString(Data, 118, 6);
        }

        internal static string Text254() {
            return TextEncoding.GetString(Data, 57680, 14);
        }

        internal static string Text255() {
            return TextEncoding.GetString(Data, 23346, 12);
        }

        internal static string Text256() {
            return TextEncoding.GetString(Data, 34992, 10);
        }

        internal static string Text257() {
            return TextEncoding.GetString(Data, 57186, 8);
        }

        internal static string Text258() {
            return TextEncoding.GetString(Data, 57080, 8);
        }

        internal static string Text259() {
            return TextEncoding.GetString(Data, 56900, 10);
        }

        /// <summary>
        /// Ends at 56766 (56754 + 12), where Text222 begins.
        /// </summary>
        internal static string Text260() {
            return TextEncoding.GetString(Data, 56754, 12);
        }

        internal static string Text261() {
            return TextEncoding.GetString(Data, 52986, 12);
        }

        /// <summary>
        /// Ends at 52912 (52902 + 10), where Text310 starts.
        /// </summary>
        internal static string Text262() {
            return TextEncoding.GetString(Data, 52902, 10);
        }

        /// <summary>
        /// Ends at 52596 (52588 + 8), where Text196 starts.
        /// </summary>
        internal static string Text263() {
            return TextEncoding.GetString(Data, 52588, 8);
        }

        /// <summary>
        /// Ends at 52542 (52530 + 12), where Text331 starts.
        /// </summary>
        internal static string Text264() {
            return TextEncoding.GetString(Data, 52530, 12);
        }

        internal static string Text265() {
            return TextEncoding.GetString(Data, 42300, 118);
        }

        internal static string Text266() {
            return TextEncoding.GetString(Data, 33254, 14);
        }

        internal static string Text267() {
            return TextEncoding.GetString(Data, 43518, 18);
        }

        internal static string Text268() {
            return TextEncoding.GetString(Data, 42544, 22);
        }

        internal static string Text269() {
            return TextEncoding.GetString(Data, 43264, 20);
        }

        internal static string Text270() {
            return TextEncoding.GetString(Data, 43042, 18);
        }

        internal static string Text271() {
            return TextEncoding.GetString(Data, 42092, 24);
        }

        internal static string Text272() {
            return TextEncoding.GetString(Data, 42820, 20);
        }

        internal static string Text273() {
            return TextEncoding.GetString(Data, 39000, 10);
        }

        /// <summary>
        /// Text283 is its first 6 bytes. Text375 starts at its end, 38640 + 18 = 38658, and
        /// encloses Text369 at 38686.
        /// </summary>
        internal static string Text274() {
            return TextEncoding.GetString(Data, 38640, 18);
        }

        internal static string Text275() {
            return TextEncoding.GetString(Data, 40608, 62);
        }

        internal static string Text276() {
            return TextEncoding.GetString(Data, 30688, 56);
        }

        internal static string Text277() {
            return TextEncoding.GetString(Data, 45162, 44);
        }

        internal static string Text278() {
            return TextEncoding.GetString(Data, 43978, 44);
        }

        internal static string Text279() {
            return TextEncoding.GetString(Data, 3204, 50);
        }

        internal static string Text280() {
            return TextEncoding.GetString(Data, 43294, 68);
        }

        internal static string Text281() {
            return TextEncoding.GetString(Data, 45528, 8);
        }

        internal static string Text282() {
            return TextEncoding.GetString(Data, 45372, 10);
        }

        internal static string Text283() {
            return TextEncoding.GetString(Data, 38640, 6);
        }

        internal static string Text284() {
            return TextEncoding.GetString(Data, 10892, 4);
        }

        internal static string Text285() {
            return TextEncoding.GetString(Data, 4254, 28);
        }

        internal static string Text286() {
            return TextEncoding.GetString(Data, 44244, 24);
        }

        internal static string Text287() {
            return TextEncoding.GetString(Data, 7594, 32);
        }

        internal static string Text288() {
            return TextEncoding.GetString(Data, 49272, 12);
        }

        internal static string Text289() {
            return TextEncoding.GetString(Data, 6772, 22);
        }

        /// <summary>
        /// Starts at 23702 = 23692 + 10, the end of Text355.
        /// </summary>
        internal static string Text290() {
            return TextEncoding.GetString(Data, 23702, 28);
        }

        internal static string Text291() {
            return TextEncoding.GetString(Data, 23268, 26);
        }

        internal static string Text292() {
            return TextEncoding.GetString(Data, 9400, 20);
        }

        internal static string Text293() {
            return TextEncoding.GetString(Data, 10822, 16);
        }

        internal static string Text294() {
            return TextEncoding.GetString(Data, 3944, 16);
        }

        internal static string Text295() {
            return TextEncoding.GetString(Data, 10108, 20);
        }

        internal static string Text296() {
            return TextEncoding.GetString(Data, 9488, 46);
        }

        internal static string Text297() {
            return TextEncoding.GetString(Data, 9074, 22);
        }

        internal static string Text298() {
            return TextEncoding.GetString(Data, 8554, 32);
        }

        internal static string Text299() {
            return TextEncoding.GetString(Data, 8204, 32);
        }

        internal static string Text300() {
            return TextEncoding.GetString(Data, 7050, 16);
        }

        internal static string Text301() {
            return TextEncoding.GetString(Data, 6746, 26);
        }

        internal static string Text302() {
            return TextEncoding.GetString(Data, 6292, 22);
        }

        internal static string Text303() {
            return TextEncoding.GetString(Data, 5998, 34);
        }

        /// <summary>
        /// Ends at 3868 (3858 + 10), where Text402 begins.
        /// </summary>
        internal static string Text304() {
            return TextEncoding.GetString(Data, 3858, 10);
        }

        internal static string Text305() {
            return TextEncoding.GetString(Data, 3734, 42);
        }

        internal static string Text306() {
            return TextEncoding.GetString(Data, 3166, 38);
        }

        internal static string Text307() {
            return TextEncoding.GetString(Data, 2494, 36);
        }

        internal static string Text308() {
            return TextEncoding.GetString(Data, 2516, 16);
        }

        internal static string Text309() {
            return TextEncoding.GetString(Data, 57342, 34);
        }

        internal static string Text310() {
            return TextEncoding.GetString(Data, 52912, 30);
        }

        internal static string Text311() {
            return TextEncoding.GetString(Data, 52318, 10);
        }

        internal static string Text312() {
            return TextEncoding.GetString(Data, 6762, 10);
        }

        internal static string Text313() {
            return TextEncoding.GetString(Data, 38130, 30);
        }

        internal static string Text314() {
            return TextEncoding.GetString(Data, 33524, 46);
        }

        internal static string Text315() {
            return TextEncoding.GetString(Data, 28944, 34);
        }

        internal static string Text316() {
            return TextEncoding.GetString(Data, 49518, 32);
        }

        internal static string Text317() {
            return TextEncoding.GetString(Data, 49186, 42);
        }

        internal static string Text318() {
            return TextEncoding.GetString(Data, 45340, 32);
        }

        internal static string Text319() {
            return TextEncoding.GetString(Data, 56980, 28);
        }

        internal static string Text320() {
            return TextEncoding.GetString(Data, 46078, 18);
        }

        internal static string Text321() {
            return TextEncoding.GetString(Data, 45682, 36);
        }

        internal static string Text322() {
            return TextEncoding.GetString(Data, 9428, 40);
        }

        internal static string Text323() {
            return TextEncoding.GetString(Data, 49880, 34);
        }

        internal static string Text324() {
            return TextEncoding.GetString(Data, 51076, 38);
        }

        internal static string Text325() {
            return TextEncoding.GetString(Data, 50502, 36);
        }

        /// <summary>
        /// Ends at 23656 (23644 + 12), where Text357 starts.
        /// </summary>
        internal static string Text326() {
            return TextEncoding.GetString(Data, 23644, 12);
        }

        /// <summary>
        /// Text330 reads the first 16 of these 32 bytes from the same offset, 3298.
        /// </summary>
        internal static string Text327() {
            return TextEncoding.GetString(Data, 3298, 32);
        }

        internal static string Text328() {
            return TextEncoding.GetString(Data, 51976, 72);
        }

        internal static string Text329() {
            return TextEncoding.GetString(Data, 51032, 36);
        }

        internal static string Text330() {
            return TextEncoding.GetString(Data, 3298, 16);
        }

        internal static string Text331() {
            return TextEncoding.GetString(Data, 52542, 18);
        }

        internal static string Text332() {
            return TextEncoding.GetString(Data, 53096, 32);
        }

        /// <summary>
        /// Ends at 57680 (57648 + 32), where Text254 starts.
        /// </summary>
        internal static string Text333() {
            return TextEncoding.GetString(Data, 57648, 32);
        }

        internal static string Text334() {
            return TextEncoding.GetString(Data, 57216, 18);
        }

        internal static string Text335() {
            return TextEncoding.GetString(Data, 30612, 8);
        }

        internal static string Text336() {
            return TextEncoding.GetString(Data, 39834, 44);
        }

        internal static string Text337() {
            return TextEncoding.GetString(Data, 8086, 44);
        }

        internal static string Text338() {
            return TextEncoding.GetString(Data, 7310, 50);
        }

        internal static string Text339() {
            return TextEncoding.GetString(Data, 32916, 16);
        }

        internal static string Text340() {
            return TextEncoding.GetString(Data, 2646, 20);
        }

        internal static string Text341() {
            return TextEncoding.GetString(Data, 32972, 8);
        }

        internal static string Text342() {
            return TextEncoding.GetString(Data, 32352, 38);
        }

        /// <summary>
        /// Part of the run Text354 at 29042 (+38), Text186 at 29080 (+4), this span at 29084 (+18)
        /// and Text367 at 29102 (+8).
        /// </summary>
        internal static string Text343() {
            return TextEncoding.GetString(Data, 29084, 18);
        }

        /// <summary>
        /// These are the first 18 of Text337's 44 bytes from 8086.
        /// </summary>
        internal static string Text344() {
            return TextEncoding.GetString(Data, 8086, 18);
        }

        internal static string Text345() {
            return TextEncoding.GetString(Data, 31342, 18);
        }

        internal static string Text346() {
            return TextEncoding.GetString(Data, 40718, 24);
        }

        internal static string Text347() {
            return TextEncoding.GetString(Data, 30744, 16);
        }

        internal static string Text348() {
            return TextEncoding.GetString(Data, 40100, 26);
        }

        internal static string Text349() {
            return TextEncoding.GetString(Data, 7360, 22);
        }

        internal static string Text350() {
            return TextEncoding.GetString(Data, 8802, 20);
        }

        internal static string Text351() {
            return TextEncoding.GetString(Data, 30620, 34);
        }

        internal static string Text352() {
            return TextEncoding.GetString(Data, 30006, 30);
        }

        internal static string Text353() {
            return TextEncoding.GetString(Data, 29266, 22);
        }

        internal static string Text354() {
            return TextEncoding.GetString(Data, 29042, 38);
        }

        internal static string Text355() {
            return TextEncoding.GetString(Data, 23692, 10);
        }

        internal static string Text356() {
            return TextEncoding.GetString(Data, 23294, 18);
        }

        internal static string Text357() {
            return TextEncoding.GetString(Data, 23656, 18);
        }

        internal static string Text358() {
            return TextEncoding.GetString(Data, 22914, 28);
        }

        /// <summary>
        /// Starts at 10838, right after Text293 (10822 + 16), and ends at 10891, so Text284 at
        /// 10892 follows directly.
        /// </summary>
        internal static string Text359() {
            return TextEncoding.GetString(Data, 10838, 54);
        }

        internal static string Text360() {
            return TextEncoding.GetString(Data, 9622, 44);
        }

        internal static string Text361() {
            return TextEncoding.GetString(Data, 274, 20);
        }

        internal static string Text362() {
            return TextEncoding.GetString(Data, 23764, 8);
        }

        internal static string Text363() {
            return TextEncoding.GetString(Data, 8536, 18);
        }

        internal static string Text364() {
            return TextEncoding.GetString(Data, 44750, 110);
        }

        internal static string Text365() {
            return TextEncoding.GetString(Data, 51674, 30);
        }

        internal static string Text366() {
            return TextEncoding.GetString(Data, 29936, 38);
        }

        internal static string Text367() {
            return TextEncoding.GetString(Data, 29102, 8);
        }

        internal static string Text368() {
            return TextEncoding.GetString(Data, 51438, 30);
        }

        internal static string Text369() {
            return TextEncoding.GetString(Data, 38686, 10);
        }

        /// <summary>
        /// Opens the run Text370 at 3418 (+22), Text021 at 3440 (+70), Text403 at 3510 (+38) and
        /// Text132 at 3548 (+82), ending at 3629. Text091, Text098, Text103 and Text095 fall inside
        /// Text132.
        /// </summary>
        internal static string Text370() {
            return TextEncoding.GetString(Data, 3418, 22);
        }

        internal static string Text371() {
            return TextEncoding.GetString(Data, 6492, 32);
        }

        internal static string Text372() {
            return TextEncoding.GetString(Data, 6188, 38);
        }

        internal static string Text373() {
            return TextEncoding.GetString(Data, 31036, 32);
        }

        /// <summary>
        /// Its span 24032..24039 is the tail of Text399's 23930..24039.
        /// </summary>
        internal static string Text374() {
            return TextEncoding.GetString(Data, 24032, 8);
        }

        internal static string Text375() {
            return TextEncoding.GetString(Data, 38658, 152);
        }

        internal static string Text376() {
            return TextEncoding.GetString(Data, 31374, 36);
        }

        internal static string Text377() {
            return TextEncoding.GetString(Data, 8512, 24);
        }

        internal static string Text378() {
            return TextEncoding.GetString(Data, 8236, 18);
        }

        internal static string Text379() {
            return TextEncoding.GetString(Data, 8052, 20);
        }

        internal static string Text380() {
            return TextEncoding.GetString(Data, 7544, 20);
        }

        internal static string Text381() {
            return TextEncoding.GetString(Data, 7166, 32);
        }

        internal static string Text382() {
            return TextEncoding.GetString(Data, 15958, 8);
        }

        internal static string Text383() {
            return TextEncoding.GetString(Data, 39288, 10);
        }

        /// <summary>
        /// Text383 is its 10-byte prefix. Text389 and Text390 start two bytes earlier, at 39286,
        /// where Text199 (39234 + 52) ends, and Text390 ends together with this span at 39304.
        /// </summary>
        internal static string Text384() {
            return TextEncoding.GetString(Data, 39288, 16);
        }

        internal static string Text385() {
            return TextEncoding.GetString(Data, 39018, 4);
        }

        internal static string Text386() {
            return TextEncoding.GetString(Data, 39012, 10);
        }

        internal static string Text387() {
            return TextEncoding.GetString(Data, 39010, 4);
        }

        /// <summary>
        /// Text387, Text388 and Text392 all start at 39010, where Text273 (39000 + 10) ends, and
        /// read 4, 10 and 12 bytes. Text386 (39012 + 10) ends together with Text392 at 39022.
        /// </summary>
        internal static string Text388() {
            return TextEncoding.GetString(Data, 39010, 10);
        }

        internal static string Text389() {
            return TextEncoding.GetString(Data, 39286, 12);
        }

        internal static string Text390() {
            return TextEncoding.GetString(Data, 39286, 18);
        }

        internal static string Text391() {
            return TextEncoding.GetString(Data, 39048, 6);
        }

        internal static string Text392() {
            return TextEncoding.GetString(Data, 39010, 12);
        }

        internal static string Text393() {
            return TextEncoding.GetString(Data, 40770, 8);
        }

        internal static string Text394() {
            return TextEncoding.GetString(Data, 40742, 10);
        }

        internal static string Text395() {
            return TextEncoding.GetString(Data, 40240, 6);
        }

        internal static string Text396() {
            return TextEncoding.GetString(Data, 3144, 2);
        }

        internal static string Text397() {
            return TextEncoding.GetString(Data, 3930, 14);
        }

        /// <summary>
        /// Middle of the run Text031 (10146 + 94), this span at 10240 (+116), Text111 at 10356
        /// (+42) and Text065 at 10398.
        /// </summary>
        internal static string Text398() {
            return TextEncoding.GetString(Data, 10240, 116);
        }

        internal static string Text399() {
            return TextEncoding.GetString(Data, 23930, 110);
        }

        internal static string Text400() {
            return TextEncoding.GetString(Data, 30502, 110);
        }

        internal static string Text401() {
            return TextEncoding.GetString(Data, 31912, 30);
        }

        internal static string Text402() {
            return TextEncoding.GetString(Data, 3868, 32);
        }

        internal static string Text403() {
            return TextEncoding.GetString(Data, 3510, 38);
        }

        internal static string Text404() {
            return TextEncoding.GetString(Data, 46234, 28);
        }

        internal static string Text405() {
            return TextEncoding.GetString(Data, 2926, 46);
        }

        internal static string Text406() {
            return TextEncoding.GetString(Data, 32812, 40);
        }

        internal static string Text407() {
            return TextEncoding.GetString(Data, 50640, 108);
        }

        internal static string Text408() {
            return TextEncoding.GetString(Data, 34124, 116);
        }

        internal static string Text409() {
            return TextEncoding.GetString(Data, 39438, 126);
        }

        internal static string Text410() {
            return TextEncoding.GetString(Data, 10198, 42);
        }

        internal static string Text411() {
            return TextEncoding.GetString(Data, 31854, 28);
        }

        internal static string Text412() {
            return TextEncoding.GetString(Data, 10438, 32);
        }

        internal static string Text413() {
            return TextEncoding.GetString(Data, 33164, 30);
        }

        internal static string Text414() {
            return TextEncoding.GetString(Data, 42418, 126);
        }

        internal static string Text415() {
            return TextEncoding.GetString(Data, 43362, 36);
        }

        internal static string Text416() {
            return TextEncoding.GetString(Data, 38112, 18);
        }

        internal static string Text417() {
            return TextEncoding.GetString(Data, 45278, 36);
        }

        internal static string Text418() {
            return TextEncoding.GetString(Data, 44478, 50);
        }

        internal static string Text419() {
            return TextEncoding.GetString(Data, 45382, 48);
        }

        /// <summary>
        /// Reads 204 bytes, from 44546 to 44749, between Text102 and Text364 with no gap on either
        /// side.
        /// </summary>
        internal static string Text420() {
            return TextEncoding.GetString(Data, 44546, 204);
        }

        internal static string Text421() {
            return TextEncoding.GetString(Data, 41030, 120);
        }

        internal static string Text422() {
            return TextEncoding.GetString(Data, 49384, 72);
        }

        /// <summary>
        /// Ends at 39000 (38960 + 40), where Text273 begins.
        /// </summary>
        internal static string Text423() {
            return TextEncoding.GetString(Data, 38960, 40);
        }

        internal static string Text424() {
            return TextEncoding.GetString(Data, 38344, 44);
        }

        /// <summary>
        /// Ends at 33864 (33728 + 136). Its start is the end of Text144 (33610 + 118).
        /// </summary>
        internal static string Text425() {
            return TextEncoding.GetString(Data, 33728, 136);
        }
    }
}
