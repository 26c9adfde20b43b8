/*
 * Decodes fixed byte ranges of the shared Blob array into strings through TextEncoding.GetString,
 * with one parameterless accessor per range. Each method's name repeats its two constant
 * arguments, the start offset and the byte count, so ReadText34194Len132 reads the 132 bytes at
 * offsets 34194 through 34325. No method takes input, keeps state or stores its result, so every
 * call repeats the decode with the same constants and returns what GetString returns. Many ranges
 * touch or overlap one another, so several accessors read the same bytes. Moving or resizing data
 * in Blob means changing every accessor whose range includes those bytes.
 */
namespace Pelvera.DocKIT.UX.View
{
    public sealed partial class StringTable
    {
        /// <summary>
        /// Reads bytes 34194 through 34325, since 34194 + 132 = 34326. That first byte past the
        /// range is exactly where ReadText34326Len20 begins, so the two ranges sit back to back and
        /// share no byte. Growing this count or lowering the next offset would make them overlap.
        /// </summary>
        internal static string ReadText34194Len132()
        {
            return TextEncoding.GetString(Blob, 34194, 132);
        }

        /// <summary>
        /// Reads bytes 30176 through 30331, since 30176 + 156 = 30332. Like every accessor here it
        /// has no check of its own, so what happens with a range that runs past the end of Blob is
        /// decided by TextEncoding.GetString.
        /// </summary>
        internal static string ReadText30176Len156()
        {
            return TextEncoding.GetString(Blob, 30176, 156);
        }

        /// <summary>
        /// The offset and count are constants with no branch around them. The returned text depends
        /// only on the contents of Blob and on TextEncoding, so two calls can only differ if those
        /// shared values change between them.
        /// </summary>
        internal static string ReadText123450Len32()
        {
            return TextEncoding.GetString(Blob, 123450, 32);
        }

        internal static string ReadText90898Len94()
        {
            return TextEncoding.GetString(Blob, 90898, 94);
        }

        internal static string ReadText31496Len38()
        {
            return TextEncoding.GetString(Blob, 31496, 38);
        }

        /// <summary>
        /// Ends at 155872 (155844 + 28), the start of ReadText155872Len30, so these two accessors
        /// read adjacent ranges that together span 58 bytes, 155844 through 155901.
        /// </summary>
        internal static string ReadText155844Len28()
        {
            return TextEncoding.GetString(Blob, 155844, 28);
        }

        internal static string ReadText37074Len44()
        {
            return TextEncoding.GetString(Blob, 37074, 44);
        }

        internal static string ReadText216572Len10()
        {
            return TextEncoding.GetString(Blob, 216572, 10);
        }

        /// <summary>
        /// Shares its start offset 29718 with ReadText29718Len64. This one reaches 29795, so its
        /// range holds the other's 64 bytes followed by 14 more, offsets 29782 through 29795, that
        /// only this accessor reads.
        /// </summary>
        internal static string ReadText29718Len78()
        {
            return TextEncoding.GetString(Blob, 29718, 78);
        }

        internal static string ReadText16396Len44()
        {
            return TextEncoding.GetString(Blob, 16396, 44);
        }

        internal static string ReadText228888Len80()
        {
            return TextEncoding.GetString(Blob, 228888, 80);
        }

        internal static string ReadText233200Len88()
        {
            return TextEncoding.GetString(Blob, 233200, 88);
        }

        internal static string ReadText20934Len132()
        {
            return TextEncoding.GetString(Blob, 20934, 132);
        }

        internal static string ReadText246350Len30()
        {
            return TextEncoding.GetString(Blob, 246350, 30);
        }

        internal static string ReadText95638Len16()
        {
            return TextEncoding.GetString(Blob, 95638, 16);
        }

        internal static string ReadText95308Len16()
        {
            return TextEncoding.GetString(Blob, 95308, 16);
        }

        internal static string ReadText116174Len12()
        {
            return TextEncoding.GetString(Blob, 116174, 12);
        }

        internal static string ReadText26728Len12()
        {
            return TextEncoding.GetString(Blob, 26728, 12);
        }

        internal static string ReadText12232Len16()
        {
            return TextEncoding.GetString(Blob, 12232, 16);
        }

        internal static string ReadText94464Len16()
        {
            return TextEncoding.GetString(Blob, 94464, 16);
        }

        internal static string ReadText4442Len12()
        {
            return TextEncoding.GetString(Blob, 4442, 12);
        }

        internal static string ReadText208908Len76()
        {
            return TextEncoding.GetString(Blob, 208908, 76);
        }

        internal static string ReadText239326Len44()
        {
            return TextEncoding.GetString(Blob, 239326, 44);
        }

        /// <summary>
        /// The shorter read at 29718: its range is the first 64 of the 78 bytes that
        /// ReadText29718Len78 covers, ending at 29781. Changing bytes in that shared stretch
        /// changes the input of both accessors.
        /// </summary>
        internal static string ReadText29718Len64()
        {
            return TextEncoding.GetString(Blob, 29718, 64);
        }

        internal static string ReadText243246Len22()
        {
            return TextEncoding.GetString(Blob, 243246, 22);
        }

        internal static string ReadText64652Len52()
        {
            return TextEncoding.GetString(Blob, 64652, 52);
        }

        /// <summary>
        /// Spans 1766 through 1893 (1766 + 128 = 1894). ReadText1836Len12 reads offsets 1836
        /// through 1847, which lie wholly inside this range starting 70 bytes in, so those 12 bytes
        /// feed both results.
        /// </summary>
        internal static string ReadText1766Len128()
        {
            return TextEncoding.GetString(Blob, 1766, 128);
        }

        internal static string ReadText3376Len52()
        {
            return TextEncoding.GetString(Blob, 3376, 52);
        }

        internal static string ReadText151818Len28()
        {
            return TextEncoding.GetString(Blob, 151818, 28);
        }

        internal static string ReadText3834Len24()
        {
            return TextEncoding.GetString(Blob, 3834, 24);
        }

        internal static string ReadText165204Len20()
        {
            return TextEncoding.GetString(Blob, 165204, 20);
        }

        /// <summary>
        /// Offsets 39476 through 39491 sit inside the 358-byte range of ReadText39382Len358, 94
        /// bytes after its start (39476 - 39382 = 94).
        /// </summary>
        internal static string ReadText39476Len16()
        {
            return TextEncoding.GetString(Blob, 39476, 16);
        }

        /// <summary>
        /// Follows straight on from ReadText155844Len28 and reads through 155901.
        /// </summary>
        internal static string ReadText155872Len30()
        {
            return TextEncoding.GetString(Blob, 155872, 30);
        }

        /// <summary>
        /// Ends at 39740 (39714 + 26), the same end as ReadText39382Len358 (39382 + 358 = 39740),
        /// so this range is exactly the last 26 bytes of that longer one.
        /// </summary>
        internal static string ReadText39714Len26()
        {
            return TextEncoding.GetString(Blob, 39714, 26);
        }

        internal static string ReadText153282Len36()
        {
            return TextEncoding.GetString(Blob, 153282, 36);
        }

        /// <summary>
        /// Offsets 39596 through 39627 also lie inside ReadText39382Len358, beginning 214 bytes
        /// after its start.
        /// </summary>
        internal static string ReadText39596Len32()
        {
            return TextEncoding.GetString(Blob, 39596, 32);
        }

        internal static string ReadText67448Len16()
        {
            return TextEncoding.GetString(Blob, 67448, 16);
        }

        /// <summary>
        /// Its 12 bytes, 1836 through 1847, are a slice of the range ReadText1766Len128 reads.
        /// </summary>
        internal static string ReadText1836Len12()
        {
            return TextEncoding.GetString(Blob, 1836, 12);
        }

        internal static string ReadText6230Len46()
        {
            return TextEncoding.GetString(Blob, 6230, 46);
        }

        internal static string ReadText5006Len42()
        {
            return TextEncoding.GetString(Blob, 5006, 42);
        }

        internal static string ReadText159870Len16()
        {
            return TextEncoding.GetString(Blob, 159870, 16);
        }

        internal static string ReadText38032Len46()
        {
            return TextEncoding.GetString(Blob, 38032, 46);
        }

        internal static string ReadText17568Len46()
        {
            return TextEncoding.GetString(Blob, 17568, 46);
        }

        internal static string ReadText15970Len20()
        {
            return TextEncoding.GetString(Blob, 15970, 20);
        }

        /// <summary>
        /// Continues straight on from ReadText34194Len132 and reads through 34345.
        /// </summary>
        internal static string ReadText34326Len20()
        {
            return TextEncoding.GetString(Blob, 34326, 20);
        }

        internal static string ReadText14270Len16()
        {
            return TextEncoding.GetString(Blob, 14270, 16);
        }

        internal static string ReadText13584Len26()
        {
            return TextEncoding.GetString(Blob, 13584, 26);
        }

        internal static string ReadText13088Len38()
        {
            return TextEncoding.GetString(Blob, 13088, 38);
        }

        /// <summary>
        /// Ends at 11126 (11094 + 32), the same end as ReadText11082Len44 (11082 + 44 = 11126).
        /// This range is therefore the last 32 bytes of that one, starting 12 bytes later.
        /// </summary>
        internal static string ReadText11094Len32()
        {
            return TextEncoding.GetString(Blob, 11094, 32);
        }

        /// <summary>
        /// Starts at 11082, the first byte past ReadText11040Len42 (11040 + 42 = 11082), so these
        /// two ranges are adjacent. The 12 bytes from 11082 to 11093 are read only by this
        /// accessor, and the rest are shared with ReadText11094Len32.
        /// </summary>
        internal static string ReadText11082Len44()
        {
            return TextEncoding.GetString(Blob, 11082, 44);
        }

        /// <summary>
        /// Starts at 9812, exactly where ReadText9750Len62 ends (9750 + 62 = 9812), and reads
        /// through 9837.
        /// </summary>
        internal static string ReadText9812Len26()
        {
            return TextEncoding.GetString(Blob, 9812, 26);
        }

        /// <summary>
        /// Reads 9052 through 9089. The first byte past it, 9090, is where ReadText9090Len10
        /// begins, so the two are back to back.
        /// </summary>
        internal static string ReadText9052Len38()
        {
            return TextEncoding.GetString(Blob, 9052, 38);
        }

        internal static string ReadText7986Len36()
        {
            return TextEncoding.GetString(Blob, 7986, 36);
        }

        internal static string ReadText62780Len36()
        {
            return TextEncoding.GetString(Blob, 62780, 36);
        }

        internal static string ReadText214900Len18()
        {
            return TextEncoding.GetString(Blob, 214900, 18);
        }

        /// <summary>
        /// Same start as ReadText58438Len28. This one covers 58438 through 58491, while the other
        /// stops at 58465, so the first 28 bytes are read by both.
        /// </summary>
        internal static string ReadText58438Len54()
        {
            return TextEncoding.GetString(Blob, 58438, 54);
        }

        /// <summary>
        /// Ends at 21832 (21800 + 32), the start of ReadText21832Len66, which runs on to 21897.
        /// </summary>
        internal static string ReadText21800Len32()
        {
            return TextEncoding.GetString(Blob, 21800, 32);
        }

        /// <summary>
        /// Reads only the first 28 bytes of the 54-byte range that ReadText58438Len54 covers.
        /// </summary>
        internal static string ReadText58438Len28()
        {
            return TextEncoding.GetString(Blob, 58438, 28);
        }

        internal static string ReadText222Len10()
        {
            return TextEncoding.GetString(Blob, 222, 10);
        }

        /// <summary>
        /// One of four 6-byte reads, with ReadText31106Len6, ReadText41090Len6 and
        /// ReadText58030Len6. Every offset and count passed in this file is an even number, and the
        /// counts run from 2 up to 358.
        /// </summary>
        internal static string ReadText41900Len6()
        {
            return TextEncoding.GetString(Blob, 41900, 6);
        }

        internal static string ReadText43570Len20()
        {
            return TextEncoding.GetString(Blob, 43570, 20);
        }

        internal static string ReadText22726Len40()
        {
            return TextEncoding.GetString(Blob, 22726, 40);
        }

        /// <summary>
        /// Starts at 27068, the first byte past ReadText27010Len58 (27010 + 58 = 27068), and reads
        /// through 27143. ReadText27010Len52 stops 6 bytes earlier, at 27061, so it does not touch
        /// this range.
        /// </summary>
        internal static string ReadText27068Len76()
        {
            return TextEncoding.GetString(Blob, 27068, 76);
        }

        internal static string ReadText24800Len54()
        {
            return TextEncoding.GetString(Blob, 24800, 54);
        }

        /// <summary>
        /// At 358 bytes this is the longest read in the file, covering 39382 through 39739.
        /// ReadText39476Len16, ReadText39596Len32 and ReadText39714Len26 all read slices of it, and
        /// the last of these ends exactly where this range ends. Editing any of those bytes changes
        /// all four results.
        /// </summary>
        internal static string ReadText39382Len358()
        {
            return TextEncoding.GetString(Blob, 39382, 358);
        }

        /// <summary>
        /// Reads 48818 through 48875 (48818 + 58 = 48876). ReadText48876Len202 begins at the very
        /// next byte.
        /// </summary>
        internal static string ReadText48818Len58()
        {
            return TextEncoding.GetString(Blob, 48818, 58);
        }

        /// <summary>
        /// Ends at 27950 (27908 + 42), the start offset of ReadText27950Len10.
        /// </summary>
        internal static string ReadText27908Len42()
        {
            return TextEncoding.GetString(Blob, 27908, 42);
        }

        /// <summary>
        /// The 202 bytes from 48876 through 49077 follow directly on the range of
        /// ReadText48818Len58. Only the 358-, 248- and 214-byte reads in this file are longer.
        /// </summary>
        internal static string ReadText48876Len202()
        {
            return TextEncoding.GetString(Blob, 48876, 202);
        }

        internal static string ReadText42628Len56()
        {
            return TextEncoding.GetString(Blob, 42628, 56);
        }

        /// <summary>
        /// Starts at 41228, the first byte past ReadText41176Len52 (41176 + 52 = 41228), and reads
        /// through 41267.
        /// </summary>
        internal static string ReadText41228Len40()
        {
            return TextEncoding.GetString(Blob, 41228, 40);
        }

        internal static string ReadText50320Len56()
        {
            return TextEncoding.GetString(Blob, 50320, 56);
        }

        internal static string ReadText23308Len24()
        {
            return TextEncoding.GetString(Blob, 23308, 24);
        }

        internal static string ReadText119436Len14()
        {
            return TextEncoding.GetString(Blob, 119436, 14);
        }

        internal static string ReadText97494Len28()
        {
            return TextEncoding.GetString(Blob, 97494, 28);
        }

        internal static string ReadText96842Len24()
        {
            return TextEncoding.GetString(Blob, 96842, 24);
        }

        internal static string ReadText74392Len48()
        {
            return TextEncoding.GetString(Blob, 74392, 48);
        }

        internal static string ReadText95352Len46()
        {
            return TextEncoding.GetString(Blob, 95352, 46);
        }

        /// <summary>
        /// One of four 2-byte reads, along with ReadText8Len2, ReadText126Len2 and ReadText160Len2.
        /// Two is the smallest count any accessor in this file passes.
        /// </summary>
        internal static string ReadText446Len2()
        {
            return TextEncoding.GetString(Blob, 446, 2);
        }

        /// <summary>
        /// Reads offsets 8 and 9; no accessor here starts lower in Blob.
        /// </summary>
        internal static string ReadText8Len2()
        {
            return TextEncoding.GetString(Blob, 8, 2);
        }

        /// <summary>
        /// Starts at 70914, where ReadText70842Len72 ends (70842 + 72 = 70914), and reads through
        /// 70969. This opens a run of twelve consecutive accessors that all pass a count of 56 but
        /// start at different offsets, so their ranges have the same size, not the same bytes.
        /// </summary>
        internal static string ReadText70914Len56()
        {
            return TextEncoding.GetString(Blob, 70914, 56);
        }

        internal static string ReadText69300Len56()
        {
            return TextEncoding.GetString(Blob, 69300, 56);
        }

        internal static string ReadText67524Len56()
        {
            return TextEncoding.GetString(Blob, 67524, 56);
        }

        internal static string ReadText65666Len56()
        {
            return TextEncoding.GetString(Blob, 65666, 56);
        }

        internal static string ReadText64528Len56()
        {
            return TextEncoding.GetString(Blob, 64528, 56);
        }

        internal static string ReadText63410Len56()
        {
            return TextEncoding.GetString(Blob, 63410, 56);
        }

        internal static string ReadText61358Len56()
        {
            return TextEncoding.GetString(Blob, 61358, 56);
        }

        internal static string ReadText82318Len56()
        {
            return TextEncoding.GetString(Blob, 82318, 56);
        }

        internal static string ReadText58200Len56()
        {
            return TextEncoding.GetString(Blob, 58200, 56);
        }

        internal static string ReadText56960Len56()
        {
            return TextEncoding.GetString(Blob, 56960, 56);
        }

        /// <summary>
        /// Starts at 55360, directly after the range of ReadText55338Len22 (55338 + 22 = 55360).
        /// </summary>
        internal static string ReadText55360Len56()
        {
            return TextEncoding.GetString(Blob, 55360, 56);
        }

        /// <summary>
        /// Last of the twelve 56-byte accessors in a row; it reads 73294 through 73349.
        /// </summary>
        internal static string ReadText73294Len56()
        {
            return TextEncoding.GetString(Blob, 73294, 56);
        }

        /// <summary>
        /// Reads 160032 through 160069. ReadText160070Len56 begins at the next byte, so together
        /// they cover 94 bytes without a gap.
        /// </summary>
        internal static string ReadText160032Len38()
        {
            return TextEncoding.GetString(Blob, 160032, 38);
        }

        internal static string ReadText65764Len26()
        {
            return TextEncoding.GetString(Blob, 65764, 26);
        }

        internal static string ReadText91302Len156()
        {
            return TextEncoding.GetString(Blob, 91302, 156);
        }

        internal static string ReadText20108Len10()
        {
            return TextEncoding.GetString(Blob, 20108, 10);
        }

        internal static string ReadText87342Len40()
        {
            return TextEncoding.GetString(Blob, 87342, 40);
        }

        /// <summary>
        /// Shares its start with ReadText101012Len64. This range ends at 101067, 8 bytes before the
        /// other ends at 101075, so all 56 bytes here are also read by that accessor.
        /// </summary>
        internal static string ReadText101012Len56()
        {
            return TextEncoding.GetString(Blob, 101012, 56);
        }

        /// <summary>
        /// Ends at 105114 (105096 + 18), which is the start of ReadText105114Len156, so these
        /// ranges are adjacent.
        /// </summary>
        internal static string ReadText105096Len18()
        {
            return TextEncoding.GetString(Blob, 105096, 18);
        }

        internal static string ReadText101012Len64()
        {
            return TextEncoding.GetString(Blob, 101012, 64);
        }

        internal static string ReadText104506Len78()
        {
            return TextEncoding.GetString(Blob, 104506, 78);
        }

        internal static string ReadText152390Len40()
        {
            return TextEncoding.GetString(Blob, 152390, 40);
        }

        internal static string ReadText132904Len54()
        {
            return TextEncoding.GetString(Blob, 132904, 54);
        }

        internal static string ReadText110032Len54()
        {
            return TextEncoding.GetString(Blob, 110032, 54);
        }

        /// <summary>
        /// Same start as ReadText107758Len42. This range stops at 107791, 8 bytes before that one
        /// ends at 107799, and ReadText107818Len72 starts 18 bytes after the longer one ends.
        /// </summary>
        internal static string ReadText107758Len34()
        {
            return TextEncoding.GetString(Blob, 107758, 34);
        }

        internal static string ReadText107758Len42()
        {
            return TextEncoding.GetString(Blob, 107758, 42);
        }

        internal static string ReadText106910Len14()
        {
            return TextEncoding.GetString(Blob, 106910, 14);
        }

        internal static string ReadText105902Len68()
        {
            return TextEncoding.GetString(Blob, 105902, 68);
        }

        internal static string ReadText103598Len50()
        {
            return TextEncoding.GetString(Blob, 103598, 50);
        }

        internal static string ReadText101182Len88()
        {
            return TextEncoding.GetString(Blob, 101182, 88);
        }

        /// <summary>
        /// Starts at 98384, the first byte after ReadText98340Len44 (98340 + 44 = 98384), and runs
        /// through 98449.
        /// </summary>
        internal static string ReadText98384Len66()
        {
            return TextEncoding.GetString(Blob, 98384, 66);
        }

        internal static string ReadText92512Len42()
        {
            return TextEncoding.GetString(Blob, 92512, 42);
        }

        internal static string ReadText96146Len78()
        {
            return TextEncoding.GetString(Blob, 96146, 78);
        }

        internal static string ReadText154582Len62()
        {
            return TextEncoding.GetString(Blob, 154582, 62);
        }

        internal static string ReadText118768Len42()
        {
            return TextEncoding.GetString(Blob, 118768, 42);
        }

        internal static string ReadText126Len2()
        {
            return TextEncoding.GetString(Blob, 126, 2);
        }

        internal static string ReadText87952Len14()
        {
            return TextEncoding.GetString(Blob, 87952, 14);
        }

        internal static string ReadText120778Len52()
        {
            return TextEncoding.GetString(Blob, 120778, 52);
        }

        internal static string ReadText161304Len40()
        {
            return TextEncoding.GetString(Blob, 161304, 40);
        }

        internal static string ReadText118286Len92()
        {
            return TextEncoding.GetString(Blob, 118286, 92);
        }

        internal static string ReadText20076Len22()
        {
            return TextEncoding.GetString(Blob, 20076, 22);
        }

        /// <summary>
        /// Reads 70842 through 70913. The next byte, 70914, begins ReadText70914Len56.
        /// </summary>
        internal static string ReadText70842Len72()
        {
            return TextEncoding.GetString(Blob, 70842, 72);
        }

        internal static string ReadText129768Len66()
        {
            return TextEncoding.GetString(Blob, 129768, 66);
        }

        /// <summary>
        /// Ends at 148940 (148882 + 58), the start of ReadText148940Len52.
        /// </summary>
        internal static string ReadText148882Len58()
        {
            return TextEncoding.GetString(Blob, 148882, 58);
        }

        internal static string ReadText126818Len56()
        {
            return TextEncoding.GetString(Blob, 126818, 56);
        }

        /// <summary>
        /// Reads the first 66 of the 96 bytes that ReadText146428Len96 covers, stopping at 146493.
        /// </summary>
        internal static string ReadText146428Len66()
        {
            return TextEncoding.GetString(Blob, 146428, 66);
        }

        internal static string ReadText134362Len50()
        {
            return TextEncoding.GetString(Blob, 134362, 50);
        }

        /// <summary>
        /// Shares offset 137570 with ReadText137570Len66 and reads 20 bytes further, through
        /// 137655.
        /// </summary>
        internal static string ReadText137570Len86()
        {
            return TextEncoding.GetString(Blob, 137570, 86);
        }

        internal static string ReadText140586Len88()
        {
            return TextEncoding.GetString(Blob, 140586, 88);
        }

        /// <summary>
        /// Covers 146428 through 146523. The next byte, 146524, starts ReadText146524Len72, whose
        /// end at 146596 is the start of ReadText146596Len52, so three accessors read one unbroken
        /// stretch from 146428 to 146647.
        /// </summary>
        internal static string ReadText146428Len96()
        {
            return TextEncoding.GetString(Blob, 146428, 96);
        }

        /// <summary>
        /// Its 66 bytes are the first part of the 86-byte range of ReadText137570Len86.
        /// </summary>
        internal static string ReadText137570Len66()
        {
            return TextEncoding.GetString(Blob, 137570, 66);
        }

        internal static string ReadText210656Len76()
        {
            return TextEncoding.GetString(Blob, 210656, 76);
        }

        internal static string ReadText148414Len104()
        {
            return TextEncoding.GetString(Blob, 148414, 104);
        }

        internal static string ReadText167394Len94()
        {
            return TextEncoding.GetString(Blob, 167394, 94);
        }

        internal static string ReadText155096Len34()
        {
            return TextEncoding.GetString(Blob, 155096, 34);
        }

        /// <summary>
        /// Ends at 196270 (196208 + 62), where ReadText196270Len70 starts. That one ends at 196339,
        /// 12 bytes before ReadText196352Len68 begins.
        /// </summary>
        internal static string ReadText196208Len62()
        {
            return TextEncoding.GetString(Blob, 196208, 62);
        }

        internal static string ReadText2750Len26()
        {
            return TextEncoding.GetString(Blob, 2750, 26);
        }

        /// <summary>
        /// Ends at 204960 (204902 + 58), the offset ReadText204960Len40 starts from.
        /// </summary>
        internal static string ReadText204902Len58()
        {
            return TextEncoding.GetString(Blob, 204902, 58);
        }

        internal static string ReadText5176Len10()
        {
            return TextEncoding.GetString(Blob, 5176, 10);
        }

        internal static string ReadText160070Len56()
        {
            return TextEncoding.GetString(Blob, 160070, 56);
        }

        internal static string ReadText222688Len78()
        {
            return TextEncoding.GetString(Blob, 222688, 78);
        }

        /// <summary>
        /// Ends at 207024 (206950 + 74), the offset of ReadText207024Len42.
        /// </summary>
        internal static string ReadText206950Len74()
        {
            return TextEncoding.GetString(Blob, 206950, 74);
        }

        internal static string ReadText165118Len52()
        {
            return TextEncoding.GetString(Blob, 165118, 52);
        }

        /// <summary>
        /// Covers 2750 through 2819, which includes the 26 bytes ReadText2750Len26 reads. The first
        /// byte past it, 2820, starts ReadText2820Len60.
        /// </summary>
        internal static string ReadText2750Len70()
        {
            return TextEncoding.GetString(Blob, 2750, 70);
        }

        internal static string ReadText244958Len72()
        {
            return TextEncoding.GetString(Blob, 244958, 72);
        }

        internal static string ReadText213058Len72()
        {
            return TextEncoding.GetString(Blob, 213058, 72);
        }

        internal static string ReadText162286Len60()
        {
            return TextEncoding.GetString(Blob, 162286, 60);
        }

        /// <summary>
        /// Same start as ReadText1540Len14, so both read offsets 1540 through 1551. Only the Len14
        /// accessor also reads 1552 and 1553.
        /// </summary>
        internal static string ReadText1540Len12()
        {
            return TextEncoding.GetString(Blob, 1540, 12);
        }

        internal static string ReadText215070Len8()
        {
            return TextEncoding.GetString(Blob, 215070, 8);
        }

        internal static string ReadText194234Len28()
        {
            return TextEncoding.GetString(Blob, 194234, 28);
        }

        internal static string ReadText174842Len24()
        {
            return TextEncoding.GetString(Blob, 174842, 24);
        }

        internal static string ReadText173004Len26()
        {
            return TextEncoding.GetString(Blob, 173004, 26);
        }

        internal static string ReadText170284Len42()
        {
            return TextEncoding.GetString(Blob, 170284, 42);
        }

        /// <summary>
        /// Reads the first 38 bytes, 133364 through 133401, of the 128-byte range of
        /// ReadText133364Len128.
        /// </summary>
        internal static string ReadText133364Len38()
        {
            return TextEncoding.GetString(Blob, 133364, 38);
        }

        /// <summary>
        /// Shares offset 128616 with ReadText128616Len82. ReadText128504Len92 ends at 128595, which
        /// leaves a 20-byte gap before this range.
        /// </summary>
        internal static string ReadText128616Len56()
        {
            return TextEncoding.GetString(Blob, 128616, 56);
        }

        internal static string ReadText212656Len64()
        {
            return TextEncoding.GetString(Blob, 212656, 64);
        }

        /// <summary>
        /// Its 38 bytes are also the first 38 of ReadText136310Len52.
        /// </summary>
        internal static string ReadText136310Len38()
        {
            return TextEncoding.GetString(Blob, 136310, 38);
        }

        internal static string ReadText167554Len52()
        {
            return TextEncoding.GetString(Blob, 167554, 52);
        }

        internal static string ReadText214678Len52()
        {
            return TextEncoding.GetString(Blob, 214678, 52);
        }

        /// <summary>
        /// Starts where ReadText196208Len62 ends and reads through 196339.
        /// </summary>
        internal static string ReadText196270Len70()
        {
            return TextEncoding.GetString(Blob, 196270, 70);
        }

        internal static string ReadText214094Len54()
        {
            return TextEncoding.GetString(Blob, 214094, 54);
        }

        internal static string ReadText1540Len14()
        {
            return TextEncoding.GetString(Blob, 1540, 14);
        }

        internal static string ReadText218756Len48()
        {
            return TextEncoding.GetString(Blob, 218756, 48);
        }

        /// <summary>
        /// Shares offset 112302 with ReadText112302Len120 and covers only the first 56 of that
        /// range's bytes.
        /// </summary>
        internal static string ReadText112302Len56()
        {
            return TextEncoding.GetString(Blob, 112302, 56);
        }

        internal static string ReadText195996Len46()
        {
            return TextEncoding.GetString(Blob, 195996, 46);
        }

        internal static string ReadText239802Len76()
        {
            return TextEncoding.GetString(Blob, 239802, 76);
        }

        internal static string ReadText220398Len56()
        {
            return TextEncoding.GetString(Blob, 220398, 56);
        }

        internal static string ReadText200778Len42()
        {
            return TextEncoding.GetString(Blob, 200778, 42);
        }

        /// <summary>
        /// Reads 200712 through 200751. ReadText200778Len42 starts 26 bytes later, so the two do
        /// not overlap.
        /// </summary>
        internal static string ReadText200712Len40()
        {
            return TextEncoding.GetString(Blob, 200712, 40);
        }

        internal static string ReadText33602Len16()
        {
            return TextEncoding.GetString(Blob, 33602, 16);
        }

        internal static string ReadText204426Len52()
        {
            return TextEncoding.GetString(Blob, 204426, 52);
        }

        internal static string ReadText203332Len50()
        {
            return TextEncoding.GetString(Blob, 203332, 50);
        }

        internal static string ReadText210206Len54()
        {
            return TextEncoding.GetString(Blob, 210206, 54);
        }

        internal static string ReadText209222Len52()
        {
            return TextEncoding.GetString(Blob, 209222, 52);
        }

        internal static string ReadText214756Len48()
        {
            return TextEncoding.GetString(Blob, 214756, 48);
        }

        /// <summary>
        /// Reads 1082 through 1107, the opening 26 of the 84 bytes ReadText1082Len84 covers.
        /// </summary>
        internal static string ReadText1082Len26()
        {
            return TextEncoding.GetString(Blob, 1082, 26);
        }

        internal static string ReadText241270Len26()
        {
            return TextEncoding.GetString(Blob, 241270, 26);
        }

        internal static string ReadText219584Len24()
        {
            return TextEncoding.GetString(Blob, 219584, 24);
        }

        internal static string ReadText218928Len28()
        {
            return TextEncoding.GetString(Blob, 218928, 28);
        }

        internal static string ReadText240576Len42()
        {
            return TextEncoding.GetString(Blob, 240576, 42);
        }

        internal static string ReadText11204Len24()
        {
            return TextEncoding.GetString(Blob, 11204, 24);
        }

        /// <summary>
        /// Covers 10482 through 10617. ReadText10496Len122 ends at the same byte (10496 + 122 =
        /// 10618), so its range is this one minus the first 14 bytes, and ReadText10496Len42 reads
        /// the first 42 bytes of that.
        /// </summary>
        internal static string ReadText10482Len136()
        {
            return TextEncoding.GetString(Blob, 10482, 136);
        }

        internal static string ReadText243490Len26()
        {
            return TextEncoding.GetString(Blob, 243490, 26);
        }

        /// <summary>
        /// Starts 14 bytes into the range of ReadText10482Len136 and ends at the same place, 10617.
        /// </summary>
        internal static string ReadText10496Len122()
        {
            return TextEncoding.GetString(Blob, 10496, 122);
        }

        internal static string ReadText231156Len106()
        {
            return TextEncoding.GetString(Blob, 231156, 106);
        }

        /// <summary>
        /// No accessor here starts higher in Blob; this range ends at 252623 (252574 + 50 =
        /// 252624). Every accessor gets its full range out of Blob only if Blob holds at least
        /// 252624 bytes.
        /// </summary>
        internal static string ReadText252574Len50()
        {
            return TextEncoding.GetString(Blob, 252574, 50);
        }

        internal static string ReadText226022Len42()
        {
            return TextEncoding.GetString(Blob, 226022, 42);
        }

        internal static string ReadText11462Len24()
        {
            return TextEncoding.GetString(Blob, 11462, 24);
        }

        internal static string ReadText249740Len64()
        {
            return TextEncoding.GetString(Blob, 249740, 64);
        }

        internal static string ReadText20050Len18()
        {
            return TextEncoding.GetString(Blob, 20050, 18);
        }

        /// <summary>
        /// Covers 223574 through 223629. ReadText223592Len38 ends at the same byte (223592 + 38 =
        /// 223630), so its bytes are the last 38 of this range.
        /// </summary>
        internal static string ReadText223574Len56()
        {
            return TextEncoding.GetString(Blob, 223574, 56);
        }

        /// <summary>
        /// Starts 18 bytes into the range of ReadText223574Len56 and shares its final byte, 223629.
        /// </summary>
        internal static string ReadText223592Len38()
        {
            return TextEncoding.GetString(Blob, 223592, 38);
        }

        internal static string ReadText242086Len36()
        {
            return TextEncoding.GetString(Blob, 242086, 36);
        }

        internal static string ReadText41176Len52()
        {
            return TextEncoding.GetString(Blob, 41176, 52);
        }

        internal static string ReadText10848Len100()
        {
            return TextEncoding.GetString(Blob, 10848, 100);
        }

        internal static string ReadText8180Len68()
        {
            return TextEncoding.GetString(Blob, 8180, 68);
        }

        internal static string ReadText6370Len106()
        {
            return TextEncoding.GetString(Blob, 6370, 106);
        }

        internal static string ReadText3220Len70()
        {
            return TextEncoding.GetString(Blob, 3220, 70);
        }

        internal static string ReadText26800Len98()
        {
            return TextEncoding.GetString(Blob, 26800, 98);
        }

        internal static string ReadText49314Len62()
        {
            return TextEncoding.GetString(Blob, 49314, 62);
        }

        internal static string ReadText249198Len110()
        {
            return TextEncoding.GetString(Blob, 249198, 110);
        }

        internal static string ReadText245772Len74()
        {
            return TextEncoding.GetString(Blob, 245772, 74);
        }

        /// <summary>
        /// Reads 10496 through 10537, the first 42 of the 122 bytes of ReadText10496Len122, and so
        /// also a slice of ReadText10482Len136.
        /// </summary>
        internal static string ReadText10496Len42()
        {
            return TextEncoding.GetString(Blob, 10496, 42);
        }

        internal static string ReadText13184Len60()
        {
            return TextEncoding.GetString(Blob, 13184, 60);
        }

        internal static string ReadText43456Len72()
        {
            return TextEncoding.GetString(Blob, 43456, 72);
        }

        /// <summary>
        /// Offsets 33234 through 33245 lie inside ReadText33224Len40, which spans 33224 through
        /// 33263, starting 10 bytes into it.
        /// </summary>
        internal static string ReadText33234Len12()
        {
            return TextEncoding.GetString(Blob, 33234, 12);
        }

        /// <summary>
        /// Same start as ReadText35054Len40; this one reads 6 more bytes, through 35099.
        /// </summary>
        internal static string ReadText35054Len46()
        {
            return TextEncoding.GetString(Blob, 35054, 46);
        }

        /// <summary>
        /// Includes the 12 bytes 33234 through 33245 that ReadText33234Len12 reads.
        /// </summary>
        internal static string ReadText33224Len40()
        {
            return TextEncoding.GetString(Blob, 33224, 40);
        }

        internal static string ReadText58832Len128()
        {
            return TextEncoding.GetString(Blob, 58832, 128);
        }

        internal static string ReadText51420Len128()
        {
            return TextEncoding.GetString(Blob, 51420, 128);
        }

        internal static string ReadText35054Len40()
        {
            return TextEncoding.GetString(Blob, 35054, 40);
        }

        internal static string ReadText130544Len44()
        {
            return TextEncoding.GetString(Blob, 130544, 44);
        }

        internal static string ReadText37184Len54()
        {
            return TextEncoding.GetString(Blob, 37184, 54);
        }

        internal static string ReadText43830Len10()
        {
            return TextEncoding.GetString(Blob, 43830, 10);
        }

        /// <summary>
        /// Ends at 98384, the start of ReadText98384Len66. ReadText98340Len38 covers the first 38
        /// of these 44 bytes.
        /// </summary>
        internal static string ReadText98340Len44()
        {
            return TextEncoding.GetString(Blob, 98340, 44);
        }

        internal static string ReadText140842Len90()
        {
            return TextEncoding.GetString(Blob, 140842, 90);
        }

        internal static string ReadText42186Len70()
        {
            return TextEncoding.GetString(Blob, 42186, 70);
        }

        internal static string ReadText45476Len84()
        {
            return TextEncoding.GetString(Blob, 45476, 84);
        }

        internal static string ReadText47212Len52()
        {
            return TextEncoding.GetString(Blob, 47212, 52);
        }

        internal static string ReadText98340Len38()
        {
            return TextEncoding.GetString(Blob, 98340, 38);
        }

        internal static string ReadText57680Len20()
        {
            return TextEncoding.GetString(Blob, 57680, 20);
        }

        internal static string ReadText85914Len20()
        {
            return TextEncoding.GetString(Blob, 85914, 20);
        }

        internal static string ReadText31106Len6()
        {
            return TextEncoding.GetString(Blob, 31106, 6);
        }

        internal static string ReadText41090Len6()
        {
            return TextEncoding.GetString(Blob, 41090, 6);
        }

        internal static string ReadText32946Len32()
        {
            return TextEncoding.GetString(Blob, 32946, 32);
        }

        internal static string ReadText33634Len28()
        {
            return TextEncoding.GetString(Blob, 33634, 28);
        }

        internal static string ReadText86650Len56()
        {
            return TextEncoding.GetString(Blob, 86650, 56);
        }

        internal static string ReadText55702Len40()
        {
            return TextEncoding.GetString(Blob, 55702, 40);
        }

        internal static string ReadText54910Len86()
        {
            return TextEncoding.GetString(Blob, 54910, 86);
        }

        internal static string ReadText121984Len102()
        {
            return TextEncoding.GetString(Blob, 121984, 102);
        }

        internal static string ReadText63078Len58()
        {
            return TextEncoding.GetString(Blob, 63078, 58);
        }

        internal static string ReadText61084Len70()
        {
            return TextEncoding.GetString(Blob, 61084, 70);
        }

        internal static string ReadText211828Len106()
        {
            return TextEncoding.GetString(Blob, 211828, 106);
        }

        internal static string ReadText88518Len54()
        {
            return TextEncoding.GetString(Blob, 88518, 54);
        }

        internal static string ReadText98464Len46()
        {
            return TextEncoding.GetString(Blob, 98464, 46);
        }

        internal static string ReadText68512Len76()
        {
            return TextEncoding.GetString(Blob, 68512, 76);
        }

        internal static string ReadText71846Len62()
        {
            return TextEncoding.GetString(Blob, 71846, 62);
        }

        /// <summary>
        /// Reads 248 bytes, 101542 through 101789, the second longest range after the 358-byte read
        /// at 39382.
        /// </summary>
        internal static string ReadText101542Len248()
        {
            return TextEncoding.GetString(Blob, 101542, 248);
        }

        internal static string ReadText146814Len50()
        {
            return TextEncoding.GetString(Blob, 146814, 50);
        }

        internal static string ReadText145588Len54()
        {
            return TextEncoding.GetString(Blob, 145588, 54);
        }

        internal static string ReadText95418Len74()
        {
            return TextEncoding.GetString(Blob, 95418, 74);
        }

        internal static string ReadText196352Len68()
        {
            return TextEncoding.GetString(Blob, 196352, 68);
        }

        internal static string ReadText90290Len56()
        {
            return TextEncoding.GetString(Blob, 90290, 56);
        }

        /// <summary>
        /// Ends at 143366 (143282 + 84), which is where ReadText143366Len114 starts.
        /// </summary>
        internal static string ReadText143282Len84()
        {
            return TextEncoding.GetString(Blob, 143282, 84);
        }

        /// <summary>
        /// Starts at 114724, directly after ReadText114690Len34 (114690 + 34 = 114724), and reads
        /// through 114823.
        /// </summary>
        internal static string ReadText114724Len100()
        {
            return TextEncoding.GetString(Blob, 114724, 100);
        }

        internal static string ReadText143904Len54()
        {
            return TextEncoding.GetString(Blob, 143904, 54);
        }

        internal static string ReadText84086Len90()
        {
            return TextEncoding.GetString(Blob, 84086, 90);
        }

        internal static string ReadText80728Len102()
        {
            return TextEncoding.GetString(Blob, 80728, 102);
        }

        /// <summary>
        /// Reads 19776 through 19783. ReadText19776Len10 reads the same 8 bytes plus 19784 and
        /// 19785.
        /// </summary>
        internal static string ReadText19776Len8()
        {
            return TextEncoding.GetString(Blob, 19776, 8);
        }

        internal static string ReadText19944Len52()
        {
            return TextEncoding.GetString(Blob, 19944, 52);
        }

        internal static string ReadText15180Len16()
        {
            return TextEncoding.GetString(Blob, 15180, 16);
        }

        internal static string ReadText170984Len14()
        {
            return TextEncoding.GetString(Blob, 170984, 14);
        }

        internal static string ReadText35272Len28()
        {
            return TextEncoding.GetString(Blob, 35272, 28);
        }

        internal static string ReadText76002Len86()
        {
            return TextEncoding.GetString(Blob, 76002, 86);
        }

        internal static string ReadText154846Len60()
        {
            return TextEncoding.GetString(Blob, 154846, 60);
        }

        internal static string ReadText134554Len24()
        {
            return TextEncoding.GetString(Blob, 134554, 24);
        }

        /// <summary>
        /// Covers 133364 through 133491 and includes the 38 bytes ReadText133364Len38 reads.
        /// </summary>
        internal static string ReadText133364Len128()
        {
            return TextEncoding.GetString(Blob, 133364, 128);
        }

        internal static string ReadText160402Len66()
        {
            return TextEncoding.GetString(Blob, 160402, 66);
        }

        internal static string ReadText103500Len66()
        {
            return TextEncoding.GetString(Blob, 103500, 66);
        }

        internal static string ReadText3776Len12()
        {
            return TextEncoding.GetString(Blob, 3776, 12);
        }

        /// <summary>
        /// Offsets 9796 through 9809 lie inside the range of ReadText9750Len62, 46 bytes in, and
        /// stop 2 bytes before ReadText9812Len26 starts.
        /// </summary>
        internal static string ReadText9796Len14()
        {
            return TextEncoding.GetString(Blob, 9796, 14);
        }

        internal static string ReadText16454Len16()
        {
            return TextEncoding.GetString(Blob, 16454, 16);
        }

        internal static string ReadText153360Len12()
        {
            return TextEncoding.GetString(Blob, 153360, 12);
        }

        /// <summary>
        /// Covers 112302 through 112421, so its first 56 bytes are shared with ReadText112302Len56.
        /// </summary>
        internal static string ReadText112302Len120()
        {
            return TextEncoding.GetString(Blob, 112302, 120);
        }

        internal static string ReadText134646Len136()
        {
            return TextEncoding.GetString(Blob, 134646, 136);
        }

        internal static string ReadText131234Len56()
        {
            return TextEncoding.GetString(Blob, 131234, 56);
        }

        internal static string ReadText119986Len62()
        {
            return TextEncoding.GetString(Blob, 119986, 62);
        }

        internal static string ReadText145092Len82()
        {
            return TextEncoding.GetString(Blob, 145092, 82);
        }

        internal static string ReadText115514Len100()
        {
            return TextEncoding.GetString(Blob, 115514, 100);
        }

        internal static string ReadText113486Len46()
        {
            return TextEncoding.GetString(Blob, 113486, 46);
        }

        internal static string ReadText147522Len46()
        {
            return TextEncoding.GetString(Blob, 147522, 46);
        }

        /// <summary>
        /// Starts at 148940, right after ReadText148882Len58, and reads through 148991.
        /// </summary>
        internal static string ReadText148940Len52()
        {
            return TextEncoding.GetString(Blob, 148940, 52);
        }

        internal static string ReadText123274Len42()
        {
            return TextEncoding.GetString(Blob, 123274, 42);
        }

        internal static string ReadText125418Len52()
        {
            return TextEncoding.GetString(Blob, 125418, 52);
        }

        internal static string ReadText154780Len40()
        {
            return TextEncoding.GetString(Blob, 154780, 40);
        }

        /// <summary>
        /// At 214 bytes, 203606 through 203819, this is the third longest read in the file.
        /// </summary>
        internal static string ReadText203606Len214()
        {
            return TextEncoding.GetString(Blob, 203606, 214);
        }

        /// <summary>
        /// Ends at 174646 (174590 + 56), the start of ReadText174646Len16.
        /// </summary>
        internal static string ReadText174590Len56()
        {
            return TextEncoding.GetString(Blob, 174590, 56);
        }

        internal static string ReadText141398Len60()
        {
            return TextEncoding.GetString(Blob, 141398, 60);
        }

        internal static string ReadText170650Len90()
        {
            return TextEncoding.GetString(Blob, 170650, 90);
        }

        internal static string ReadText19776Len10()
        {
            return TextEncoding.GetString(Blob, 19776, 10);
        }

        internal static string ReadText136310Len52()
        {
            return TextEncoding.GetString(Blob, 136310, 52);
        }

        /// <summary>
        /// Reads 26 bytes further than ReadText128616Len56, through 128697.
        /// </summary>
        internal static string ReadText128616Len82()
        {
            return TextEncoding.GetString(Blob, 128616, 82);
        }

        internal static string ReadText160698Len44()
        {
            return TextEncoding.GetString(Blob, 160698, 44);
        }

        internal static string ReadText159108Len118()
        {
            return TextEncoding.GetString(Blob, 159108, 118);
        }

        internal static string ReadText203222Len54()
        {
            return TextEncoding.GetString(Blob, 203222, 54);
        }

        internal static string ReadText230836Len50()
        {
            return TextEncoding.GetString(Blob, 230836, 50);
        }

        internal static string ReadText71046Len62()
        {
            return TextEncoding.GetString(Blob, 71046, 62);
        }

        internal static string ReadText225066Len84()
        {
            return TextEncoding.GetString(Blob, 225066, 84);
        }

        /// <summary>
        /// Same start as ReadText25894Len24, which reads 8 bytes more.
        /// </summary>
        internal static string ReadText25894Len16()
        {
            return TextEncoding.GetString(Blob, 25894, 16);
        }

        internal static string ReadText224966Len14()
        {
            return TextEncoding.GetString(Blob, 224966, 14);
        }

        internal static string ReadText244314Len48()
        {
            return TextEncoding.GetString(Blob, 244314, 48);
        }

        internal static string ReadText223014Len182()
        {
            return TextEncoding.GetString(Blob, 223014, 182);
        }

        internal static string ReadText217786Len22()
        {
            return TextEncoding.GetString(Blob, 217786, 22);
        }

        internal static string ReadText217298Len40()
        {
            return TextEncoding.GetString(Blob, 217298, 40);
        }

        internal static string ReadText50626Len32()
        {
            return TextEncoding.GetString(Blob, 50626, 32);
        }

        internal static string ReadText216200Len86()
        {
            return TextEncoding.GetString(Blob, 216200, 86);
        }

        internal static string ReadText240036Len48()
        {
            return TextEncoding.GetString(Blob, 240036, 48);
        }

        internal static string ReadText208522Len38()
        {
            return TextEncoding.GetString(Blob, 208522, 38);
        }

        internal static string ReadText207596Len38()
        {
            return TextEncoding.GetString(Blob, 207596, 38);
        }

        internal static string ReadText206760Len64()
        {
            return TextEncoding.GetString(Blob, 206760, 64);
        }

        /// <summary>
        /// Starts at 204960, right after ReadText204902Len58.
        /// </summary>
        internal static string ReadText204960Len40()
        {
            return TextEncoding.GetString(Blob, 204960, 40);
        }

        internal static string ReadText233360Len32()
        {
            return TextEncoding.GetString(Blob, 233360, 32);
        }

        internal static string ReadText229768Len30()
        {
            return TextEncoding.GetString(Blob, 229768, 30);
        }

        internal static string ReadText230986Len44()
        {
            return TextEncoding.GetString(Blob, 230986, 44);
        }

        /// <summary>
        /// Same start as ReadText238990Len42; this one reads 6 bytes further, through 239037.
        /// </summary>
        internal static string ReadText238990Len48()
        {
            return TextEncoding.GetString(Blob, 238990, 48);
        }

        internal static string ReadText236816Len52()
        {
            return TextEncoding.GetString(Blob, 236816, 52);
        }

        internal static string ReadText235914Len72()
        {
            return TextEncoding.GetString(Blob, 235914, 72);
        }

        internal static string ReadText232476Len46()
        {
            return TextEncoding.GetString(Blob, 232476, 46);
        }

        internal static string ReadText21966Len46()
        {
            return TextEncoding.GetString(Blob, 21966, 46);
        }

        /// <summary>
        /// Starts at 240916, right after ReadText240876Len40, and reads through 240969.
        /// </summary>
        internal static string ReadText240916Len54()
        {
            return TextEncoding.GetString(Blob, 240916, 54);
        }

        internal static string ReadText238990Len42()
        {
            return TextEncoding.GetString(Blob, 238990, 42);
        }

        internal static string ReadText5080Len66()
        {
            return TextEncoding.GetString(Blob, 5080, 66);
        }

        /// <summary>
        /// Begins at 2820, right after ReadText2750Len70, and reads through 2879.
        /// </summary>
        internal static string ReadText2820Len60()
        {
            return TextEncoding.GetString(Blob, 2820, 60);
        }

        /// <summary>
        /// Covers 1082 through 1165, including the 26 bytes ReadText1082Len26 reads.
        /// </summary>
        internal static string ReadText1082Len84()
        {
            return TextEncoding.GetString(Blob, 1082, 84);
        }

        internal static string ReadText156030Len16()
        {
            return TextEncoding.GetString(Blob, 156030, 16);
        }

        internal static string ReadText248470Len64()
        {
            return TextEncoding.GetString(Blob, 248470, 64);
        }

        internal static string ReadText246680Len74()
        {
            return TextEncoding.GetString(Blob, 246680, 74);
        }

        internal static string ReadText74772Len44()
        {
            return TextEncoding.GetString(Blob, 74772, 44);
        }

        internal static string ReadText7114Len46()
        {
            return TextEncoding.GetString(Blob, 7114, 46);
        }

        /// <summary>
        /// Ends at 11082 (11040 + 42), the start of ReadText11082Len44.
        /// </summary>
        internal static string ReadText11040Len42()
        {
            return TextEncoding.GetString(Blob, 11040, 42);
        }

        /// <summary>
        /// Covers 9750 through 9811. The next byte starts ReadText9812Len26, and ReadText9796Len14
        /// reads a slice near this range's end.
        /// </summary>
        internal static string ReadText9750Len62()
        {
            return TextEncoding.GetString(Blob, 9750, 62);
        }

        internal static string ReadText13386Len44()
        {
            return TextEncoding.GetString(Blob, 13386, 44);
        }

        /// <summary>
        /// Starts at 12248, directly after ReadText12232Len16 (12232 + 16 = 12248).
        /// </summary>
        internal static string ReadText12248Len48()
        {
            return TextEncoding.GetString(Blob, 12248, 48);
        }

        internal static string ReadText15208Len68()
        {
            return TextEncoding.GetString(Blob, 15208, 68);
        }

        internal static string ReadText31614Len72()
        {
            return TextEncoding.GetString(Blob, 31614, 72);
        }

        internal static string ReadText164946Len100()
        {
            return TextEncoding.GetString(Blob, 164946, 100);
        }

        /// <summary>
        /// Ends at 27068 (27010 + 58), where ReadText27068Len76 starts. ReadText27010Len52 reads
        /// the first 52 of these 58 bytes.
        /// </summary>
        internal static string ReadText27010Len58()
        {
            return TextEncoding.GetString(Blob, 27010, 58);
        }

        internal static string ReadText23030Len56()
        {
            return TextEncoding.GetString(Blob, 23030, 56);
        }

        /// <summary>
        /// Starts at 21832, right after ReadText21800Len32, and reads through 21897.
        /// </summary>
        internal static string ReadText21832Len66()
        {
            return TextEncoding.GetString(Blob, 21832, 66);
        }

        internal static string ReadText35342Len54()
        {
            return TextEncoding.GetString(Blob, 35342, 54);
        }

        internal static string ReadText74054Len102()
        {
            return TextEncoding.GetString(Blob, 74054, 102);
        }

        internal static string ReadText27010Len52()
        {
            return TextEncoding.GetString(Blob, 27010, 52);
        }

        internal static string ReadText45856Len56()
        {
            return TextEncoding.GetString(Blob, 45856, 56);
        }

        internal static string ReadText44466Len74()
        {
            return TextEncoding.GetString(Blob, 44466, 74);
        }

        internal static string ReadText48380Len70()
        {
            return TextEncoding.GetString(Blob, 48380, 70);
        }

        /// <summary>
        /// Shares offset 56274 with ReadText56274Len42 and reads only its first 20 bytes.
        /// </summary>
        internal static string ReadText56274Len20()
        {
            return TextEncoding.GetString(Blob, 56274, 20);
        }

        internal static string ReadText56274Len42()
        {
            return TextEncoding.GetString(Blob, 56274, 42);
        }

        internal static string ReadText85494Len14()
        {
            return TextEncoding.GetString(Blob, 85494, 14);
        }

        /// <summary>
        /// Ends at 240916 (240876 + 40), where ReadText240916Len54 starts.
        /// </summary>
        internal static string ReadText240876Len40()
        {
            return TextEncoding.GetString(Blob, 240876, 40);
        }

        /// <summary>
        /// Ends at 55360, the start of ReadText55360Len56.
        /// </summary>
        internal static string ReadText55338Len22()
        {
            return TextEncoding.GetString(Blob, 55338, 22);
        }

        internal static string ReadText124118Len26()
        {
            return TextEncoding.GetString(Blob, 124118, 26);
        }

        internal static string ReadText53796Len32()
        {
            return TextEncoding.GetString(Blob, 53796, 32);
        }

        internal static string ReadText156592Len26()
        {
            return TextEncoding.GetString(Blob, 156592, 26);
        }

        internal static string ReadText52398Len52()
        {
            return TextEncoding.GetString(Blob, 52398, 52);
        }

        internal static string ReadText121110Len52()
        {
            return TextEncoding.GetString(Blob, 121110, 52);
        }

        internal static string ReadText58030Len6()
        {
            return TextEncoding.GetString(Blob, 58030, 6);
        }

        internal static string ReadText127438Len56()
        {
            return TextEncoding.GetString(Blob, 127438, 56);
        }

        internal static string ReadText160Len2()
        {
            return TextEncoding.GetString(Blob, 160, 2);
        }

        /// <summary>
        /// Starts a run of ten consecutive accessors that each pass a count of 72 with different
        /// offsets.
        /// </summary>
        internal static string ReadText87104Len72()
        {
            return TextEncoding.GetString(Blob, 87104, 72);
        }

        internal static string ReadText85092Len72()
        {
            return TextEncoding.GetString(Blob, 85092, 72);
        }

        internal static string ReadText82814Len72()
        {
            return TextEncoding.GetString(Blob, 82814, 72);
        }

        internal static string ReadText147970Len72()
        {
            return TextEncoding.GetString(Blob, 147970, 72);
        }

        /// <summary>
        /// Part of the unbroken stretch from 146428 through 146647. It begins where
        /// ReadText146428Len96 ends and ends where ReadText146596Len52 begins.
        /// </summary>
        internal static string ReadText146524Len72()
        {
            return TextEncoding.GetString(Blob, 146524, 72);
        }

        internal static string ReadText112108Len72()
        {
            return TextEncoding.GetString(Blob, 112108, 72);
        }

        internal static string ReadText109328Len72()
        {
            return TextEncoding.GetString(Blob, 109328, 72);
        }

        internal static string ReadText107818Len72()
        {
            return TextEncoding.GetString(Blob, 107818, 72);
        }

        internal static string ReadText105468Len72()
        {
            return TextEncoding.GetString(Blob, 105468, 72);
        }

        internal static string ReadText65572Len72()
        {
            return TextEncoding.GetString(Blob, 65572, 72);
        }

        internal static string ReadText64086Len48()
        {
            return TextEncoding.GetString(Blob, 64086, 48);
        }

        internal static string ReadText86630Len10()
        {
            return TextEncoding.GetString(Blob, 86630, 10);
        }

        internal static string ReadText62150Len14()
        {
            return TextEncoding.GetString(Blob, 62150, 14);
        }

        internal static string ReadText61782Len82()
        {
            return TextEncoding.GetString(Blob, 61782, 82);
        }

        internal static string ReadText95914Len8()
        {
            return TextEncoding.GetString(Blob, 95914, 8);
        }

        internal static string ReadText95726Len46()
        {
            return TextEncoding.GetString(Blob, 95726, 46);
        }

        /// <summary>
        /// Last of the three back-to-back ranges from 146428; it reads 146596 through 146647.
        /// </summary>
        internal static string ReadText146596Len52()
        {
            return TextEncoding.GetString(Blob, 146596, 52);
        }

        internal static string ReadText115682Len52()
        {
            return TextEncoding.GetString(Blob, 115682, 52);
        }

        internal static string ReadText111648Len170()
        {
            return TextEncoding.GetString(Blob, 111648, 170);
        }

        internal static string ReadText107242Len52()
        {
            return TextEncoding.GetString(Blob, 107242, 52);
        }

        /// <summary>
        /// Starts at 105114, right after ReadText105096Len18, and reads through 105269.
        /// </summary>
        internal static string ReadText105114Len156()
        {
            return TextEncoding.GetString(Blob, 105114, 156);
        }

        internal static string ReadText98154Len80()
        {
            return TextEncoding.GetString(Blob, 98154, 80);
        }

        internal static string ReadText166952Len62()
        {
            return TextEncoding.GetString(Blob, 166952, 62);
        }

        internal static string ReadText128504Len92()
        {
            return TextEncoding.GetString(Blob, 128504, 92);
        }

        internal static string ReadText92316Len72()
        {
            return TextEncoding.GetString(Blob, 92316, 72);
        }

        internal static string ReadText90058Len118()
        {
            return TextEncoding.GetString(Blob, 90058, 118);
        }

        /// <summary>
        /// Ends at 114724, the start offset of ReadText114724Len100.
        /// </summary>
        internal static string ReadText114690Len34()
        {
            return TextEncoding.GetString(Blob, 114690, 34);
        }

        internal static string ReadText118840Len36()
        {
            return TextEncoding.GetString(Blob, 118840, 36);
        }

        internal static string ReadText117664Len64()
        {
            return TextEncoding.GetString(Blob, 117664, 64);
        }

        internal static string ReadText120866Len88()
        {
            return TextEncoding.GetString(Blob, 120866, 88);
        }

        internal static string ReadText124664Len88()
        {
            return TextEncoding.GetString(Blob, 124664, 88);
        }

        internal static string ReadText158630Len86()
        {
            return TextEncoding.GetString(Blob, 158630, 86);
        }

        internal static string ReadText160976Len22()
        {
            return TextEncoding.GetString(Blob, 160976, 22);
        }

        internal static string ReadText30882Len18()
        {
            return TextEncoding.GetString(Blob, 30882, 18);
        }

        internal static string ReadText130782Len74()
        {
            return TextEncoding.GetString(Blob, 130782, 74);
        }

        internal static string ReadText41108Len30()
        {
            return TextEncoding.GetString(Blob, 41108, 30);
        }

        internal static string ReadText163734Len28()
        {
            return TextEncoding.GetString(Blob, 163734, 28);
        }

        internal static string ReadText162590Len64()
        {
            return TextEncoding.GetString(Blob, 162590, 64);
        }

        internal static string ReadText137932Len102()
        {
            return TextEncoding.GetString(Blob, 137932, 102);
        }

        internal static string ReadText226172Len58()
        {
            return TextEncoding.GetString(Blob, 226172, 58);
        }

        internal static string ReadText132558Len88()
        {
            return TextEncoding.GetString(Blob, 132558, 88);
        }

        internal static string ReadText161100Len92()
        {
            return TextEncoding.GetString(Blob, 161100, 92);
        }

        internal static string ReadText212338Len70()
        {
            return TextEncoding.GetString(Blob, 212338, 70);
        }

        internal static string ReadText210424Len94()
        {
            return TextEncoding.GetString(Blob, 210424, 94);
        }

        internal static string ReadText244428Len116()
        {
            return TextEncoding.GetString(Blob, 244428, 116);
        }

        internal static string ReadText147224Len106()
        {
            return TextEncoding.GetString(Blob, 147224, 106);
        }

        internal static string ReadText203080Len68()
        {
            return TextEncoding.GetString(Blob, 203080, 68);
        }

        /// <summary>
        /// Starts where ReadText143282Len84 ends and reads through 143479.
        /// </summary>
        internal static string ReadText143366Len114()
        {
            return TextEncoding.GetString(Blob, 143366, 114);
        }

        /// <summary>
        /// Starts at 9090, the first byte after ReadText9052Len38.
        /// </summary>
        internal static string ReadText9090Len10()
        {
            return TextEncoding.GetString(Blob, 9090, 10);
        }

        internal static string ReadText85438Len30()
        {
            return TextEncoding.GetString(Blob, 85438, 30);
        }

        internal static string ReadText164454Len30()
        {
            return TextEncoding.GetString(Blob, 164454, 30);
        }

        internal static string ReadText19294Len38()
        {
            return TextEncoding.GetString(Blob, 19294, 38);
        }

        internal static string ReadText17786Len52()
        {
            return TextEncoding.GetString(Blob, 17786, 52);
        }

        internal static string ReadText21182Len20()
        {
            return TextEncoding.GetString(Blob, 21182, 20);
        }

        /// <summary>
        /// Starts at 207024, directly after ReadText206950Len74, and reads through 207065.
        /// </summary>
        internal static string ReadText207024Len42()
        {
            return TextEncoding.GetString(Blob, 207024, 42);
        }

        internal static string ReadText223830Len34()
        {
            return TextEncoding.GetString(Blob, 223830, 34);
        }

        internal static string ReadText45414Len30()
        {
            return TextEncoding.GetString(Blob, 45414, 30);
        }

        internal static string ReadText25894Len24()
        {
            return TextEncoding.GetString(Blob, 25894, 24);
        }

        internal static string ReadText74340Len32()
        {
            return TextEncoding.GetString(Blob, 74340, 32);
        }

        internal static string ReadText36882Len12()
        {
            return TextEncoding.GetString(Blob, 36882, 12);
        }

        /// <summary>
        /// Starts at 174646, directly after ReadText174590Len56, and reads through 174661.
        /// </summary>
        internal static string ReadText174646Len16()
        {
            return TextEncoding.GetString(Blob, 174646, 16);
        }

        internal static string ReadText168042Len20()
        {
            return TextEncoding.GetString(Blob, 168042, 20);
        }

        internal static string ReadText27774Len36()
        {
            return TextEncoding.GetString(Blob, 27774, 36);
        }

        internal static string ReadText30036Len38()
        {
            return TextEncoding.GetString(Blob, 30036, 38);
        }

        internal static string ReadText29186Len12()
        {
            return TextEncoding.GetString(Blob, 29186, 12);
        }

        internal static string ReadText100820Len18()
        {
            return TextEncoding.GetString(Blob, 100820, 18);
        }

        /// <summary>
        /// Starts at 27950, right after ReadText27908Len42 ends.
        /// </summary>
        internal static string ReadText27950Len10()
        {
            return TextEncoding.GetString(Blob, 27950, 10);
        }

        internal static string ReadText31766Len22()
        {
            return TextEncoding.GetString(Blob, 31766, 22);
        }

        internal static string ReadText170448Len8()
        {
            return TextEncoding.GetString(Blob, 170448, 8);
        }

        /// <summary>
        /// Starts at 173030 (173004 + 26), right after ReadText173004Len26, and reads through
        /// 173045.
        /// </summary>
        internal static string ReadText173030Len16()
        {
            return TextEncoding.GetString(Blob, 173030, 16);
        }

        internal static string ReadText38450Len32()
        {
            return TextEncoding.GetString(Blob, 38450, 32);
        }

        /// <summary>
        /// Reads 196120 through 196135. ReadText195996Len46 ends at 196041, so the two ranges are
        /// separate.
        /// </summary>
        internal static string ReadText196120Len16()
        {
            return TextEncoding.GetString(Blob, 196120, 16);
        }
    }
}
