/*
 * Decodes fixed slices of one shared byte array into strings. Each internal static accessor passes
 * Blob, a start offset and a byte count to TextEncoding.GetString and returns the result. The
 * offset and count are written into each accessor's name. The accessors share only Blob and
 * TextEncoding and keep no state of their own, so they can be called in any order, and each call
 * decodes again with nothing cached. Some accessors start at the same offset with different
 * counts, and others end exactly where another begins, so changing bytes in Blob can change
 * several results at once.
 */
namespace Pelvera.DocKIT.UX.View
{
    public sealed partial class StringTable
    {
        
        /// <summary>
        /// Covers the 42 bytes from 29256 through 29297, since 29256 + 42 = 29298 is the first byte
        /// left out. The count is in bytes, not characters, so the length of the returned string
        /// depends on TextEncoding. At one byte per character it would be 42 characters long, and
        /// at two bytes per character it would be 21.
        /// </summary>
        internal static string ReadText29256Len42()
        {
            // Encoding.GetString throws ArgumentOutOfRangeException when offset plus count runs
            // past the end of the array, so this call needs Blob to hold at least 29298 bytes.
            // Nothing in this method catches that exception, so it reaches the caller. The same
            // holds, with its own end offset, for every accessor below.
            return TextEncoding.GetString(Blob, 29256, 42);
        }
        
        /// <summary>
        /// Ends at byte 74228 because 74156 + 72 = 74228, and that is where ReadText74228Len38
        /// begins. The two regions touch with no gap between them, so moving the boundary or
        /// resizing either slice changes what the other one returns.
        /// </summary>
        internal static string ReadText74156Len72()
        {
            return TextEncoding.GetString(Blob, 74156, 72);
        }
        
        /// <summary>
        /// Starts a run of three contiguous slices. 71974 + 36 = 72010 is where ReadText72010Len72
        /// starts, and 72010 + 72 = 72082 is where ReadText72082Len38 starts. Together they cover
        /// bytes 71974 through 72119 with no byte skipped.
        /// </summary>
        internal static string ReadText71974Len36()
        {
            return TextEncoding.GetString(Blob, 71974, 36);
        }
        
        /// <summary>
        /// Reads bytes 67900 to 67971. A 72-byte count shows up in many accessors here, but
        /// accessors with the same count are not related to each other, because each uses its own
        /// offset.
        /// </summary>
        internal static string ReadText67900Len72()
        {
            return TextEncoding.GetString(Blob, 67900, 72);
        }
        
        /// <summary>
        /// Covers 65722 through 65741, which is 20 bytes. If TextEncoding uses a fixed two-byte
        /// width, this gives a 10-character string. With a variable-width encoding, the character
        /// count can only be known after decoding.
        /// </summary>
        internal static string ReadText65722Len20()
        {
            return TextEncoding.GetString(Blob, 65722, 20);
        }
        
        internal static string ReadText65194Len72()
        {
            return TextEncoding.GetString(Blob, 65194, 72);
        }
        
        /// <summary>
        /// Shares its first byte with ReadText8704Len46. This accessor stops after 20 bytes, at
        /// 8723, while the other continues to 8749. Editing any byte from 8704 through 8723
        /// therefore changes both results.
        /// </summary>
        internal static string ReadText8704Len20()
        {
            return TextEncoding.GetString(Blob, 8704, 20);
        }
        
        internal static string ReadText63338Len72()
        {
            return TextEncoding.GetString(Blob, 63338, 72);
        }
        
        /// <summary>
        /// Covers 60948 through 60973. How bytes the encoding cannot map are handled is decided by
        /// TextEncoding's decoder fallback, not by this method: the fallback either substitutes
        /// replacement characters or throws DecoderFallbackException.
        /// </summary>
        internal static string ReadText60948Len26()
        {
            return TextEncoding.GetString(Blob, 60948, 26);
        }
        
        internal static string ReadText60042Len72()
        {
            return TextEncoding.GetString(Blob, 60042, 72);
        }
        
        /// <summary>
        /// The order of the accessors in the class does not follow their offsets. This slice at
        /// 58114 is declared after one at 60042 and before one at 217504, so searching the class in
        /// order says nothing about where a slice lies in Blob.
        /// </summary>
        internal static string ReadText58114Len36()
        {
            return TextEncoding.GetString(Blob, 58114, 36);
        }
        
        /// <summary>
        /// Reads from 217504 through 217575. It is one of the higher regions, so Blob must hold at
        /// least 217576 bytes before this call can return.
        /// </summary>
        internal static string ReadText217504Len72()
        {
            return TextEncoding.GetString(Blob, 217504, 72);
        }
        
        /// <summary>
        /// 55416 + 52 = 55468, which is exactly where ReadText55468Len72 starts. The two slices
        /// together cover 55416 through 55539 with no byte between them.
        /// </summary>
        internal static string ReadText55416Len52()
        {
            return TextEncoding.GetString(Blob, 55416, 52);
        }
        
        internal static string ReadText53936Len72()
        {
            return TextEncoding.GetString(Blob, 53936, 72);
        }
        
        internal static string ReadText50716Len32()
        {
            return TextEncoding.GetString(Blob, 50716, 32);
        }
        
        internal static string ReadText4358Len72()
        {
            return TextEncoding.GetString(Blob, 4358, 72);
        }
        
        internal static string ReadText48198Len24()
        {
            return TextEncoding.GetString(Blob, 48198, 24);
        }
        
        /// <summary>
        /// Ends at 46904, because 46832 + 72 = 46904, and ReadText46904Len42 begins at that byte.
        /// The two accessors read back-to-back regions with no separator between them.
        /// </summary>
        internal static string ReadText46832Len72()
        {
            return TextEncoding.GetString(Blob, 46832, 72);
        }
        
        internal static string ReadText45026Len26()
        {
            return TextEncoding.GetString(Blob, 45026, 26);
        }
        
        internal static string ReadText44318Len72()
        {
            return TextEncoding.GetString(Blob, 44318, 72);
        }
        
        internal static string ReadText42360Len30()
        {
            return TextEncoding.GetString(Blob, 42360, 30);
        }
        
        internal static string ReadText217830Len72()
        {
            return TextEncoding.GetString(Blob, 217830, 72);
        }
        
        /// <summary>
        /// Shares its starting byte 130856 with ReadText130856Len64. That accessor reads 10 more
        /// bytes, 130910 through 130919, while this one stops at 130909, so the first 54 bytes of
        /// that region feed both strings.
        /// </summary>
        internal static string ReadText130856Len54()
        {
            return TextEncoding.GetString(Blob, 130856, 54);
        }
        
        internal static string ReadText41590Len72()
        {
            return TextEncoding.GetString(Blob, 41590, 72);
        }
        
        internal static string ReadText39068Len60()
        {
            return TextEncoding.GetString(Blob, 39068, 60);
        }
        
        internal static string ReadText37960Len72()
        {
            return TextEncoding.GetString(Blob, 37960, 72);
        }
        
        internal static string ReadText35506Len36()
        {
            return TextEncoding.GetString(Blob, 35506, 36);
        }
        
        internal static string ReadText34852Len72()
        {
            return TextEncoding.GetString(Blob, 34852, 72);
        }
        
        /// <summary>
        /// Covers 238970 through 238989. The method takes no arguments and reads only Blob and
        /// TextEncoding, so calling it twice with neither changed gives equal strings.
        /// </summary>
        internal static string ReadText238970Len20()
        {
            return TextEncoding.GetString(Blob, 238970, 20);
        }
        
        internal static string ReadText237804Len72()
        {
            return TextEncoding.GetString(Blob, 237804, 72);
        }
        
        internal static string ReadText29624Len36()
        {
            return TextEncoding.GetString(Blob, 29624, 36);
        }
        
        internal static string ReadText28366Len72()
        {
            return TextEncoding.GetString(Blob, 28366, 72);
        }
        
        /// <summary>
        /// Reads 22 bytes from 26898, ending at 26919. The count is even, as it is in every
        /// accessor here, but nothing in this method checks that an even count falls on a character
        /// boundary.
        /// </summary>
        internal static string ReadText26898Len22()
        {
            return TextEncoding.GetString(Blob, 26898, 22);
        }
        
        internal static string ReadText167222Len72()
        {
            return TextEncoding.GetString(Blob, 167222, 72);
        }
        
        internal static string ReadText24186Len48()
        {
            return TextEncoding.GetString(Blob, 24186, 48);
        }
        
        internal static string ReadText22654Len72()
        {
            return TextEncoding.GetString(Blob, 22654, 72);
        }
        
        internal static string ReadText20878Len22()
        {
            return TextEncoding.GetString(Blob, 20878, 22);
        }
        
        internal static string ReadText20294Len72()
        {
            return TextEncoding.GetString(Blob, 20294, 72);
        }
        
        /// <summary>
        /// Has the smallest count of all the accessors: 6 bytes, from 17780 through 17785. If
        /// TextEncoding used four-byte units, 6 bytes would leave a partial unit at the end, and
        /// the decoder fallback would then decide the outcome.
        /// </summary>
        internal static string ReadText17780Len6()
        {
            return TextEncoding.GetString(Blob, 17780, 6);
        }
        
        internal static string ReadText220270Len72()
        {
            return TextEncoding.GetString(Blob, 220270, 72);
        }
        
        internal static string ReadText12722Len32()
        {
            return TextEncoding.GetString(Blob, 12722, 32);
        }
        
        internal static string ReadText214804Len72()
        {
            return TextEncoding.GetString(Blob, 214804, 72);
        }
        
        /// <summary>
        /// Covers 7406 through 7445, which is 40 bytes. If Blob were null, GetString would throw
        /// ArgumentNullException here before reading anything, so Blob has to be set before any
        /// accessor runs.
        /// </summary>
        internal static string ReadText7406Len40()
        {
            return TextEncoding.GetString(Blob, 7406, 40);
        }
        
        internal static string ReadText6492Len72()
        {
            return TextEncoding.GetString(Blob, 6492, 72);
        }
        
        internal static string ReadText4670Len24()
        {
            return TextEncoding.GetString(Blob, 4670, 24);
        }
        
        internal static string ReadText3450Len72()
        {
            return TextEncoding.GetString(Blob, 3450, 72);
        }
        
        internal static string ReadText1446Len32()
        {
            return TextEncoding.GetString(Blob, 1446, 32);
        }
        
        internal static string ReadText468Len72()
        {
            return TextEncoding.GetString(Blob, 468, 72);
        }
        
        /// <summary>
        /// Reaches farther into Blob than any other accessor. 250894 + 48 = 250942, so this is the
        /// call that sets the minimum size of Blob: anything shorter than 250942 bytes makes it
        /// throw.
        /// </summary>
        internal static string ReadText250894Len48()
        {
            return TextEncoding.GetString(Blob, 250894, 48);
        }
        
        internal static string ReadText247094Len72()
        {
            return TextEncoding.GetString(Blob, 247094, 72);
        }
        
        internal static string ReadText244626Len24()
        {
            return TextEncoding.GetString(Blob, 244626, 24);
        }
        
        internal static string ReadText243628Len72()
        {
            return TextEncoding.GetString(Blob, 243628, 72);
        }
        
        /// <summary>
        /// Ends at 242152, because 242122 + 30 = 242152. ReadText242170Len72 starts at 242170, so
        /// bytes 242152 through 242169 fall between the two, and neither of them reads those bytes.
        /// </summary>
        internal static string ReadText242122Len30()
        {
            return TextEncoding.GetString(Blob, 242122, 30);
        }
        
        internal static string ReadText241682Len72()
        {
            return TextEncoding.GetString(Blob, 241682, 72);
        }
        
        internal static string ReadText239370Len32()
        {
            return TextEncoding.GetString(Blob, 239370, 32);
        }
        
        internal static string ReadText235466Len72()
        {
            return TextEncoding.GetString(Blob, 235466, 72);
        }
        
        internal static string ReadText233426Len42()
        {
            return TextEncoding.GetString(Blob, 233426, 42);
        }
        
        internal static string ReadText232370Len72()
        {
            return TextEncoding.GetString(Blob, 232370, 72);
        }
        
        internal static string ReadText230098Len24()
        {
            return TextEncoding.GetString(Blob, 230098, 24);
        }
        
        /// <summary>
        /// Reads 229322 through 229393. A null TextEncoding would make this line throw
        /// NullReferenceException, because GetString is an instance method called on that member.
        /// </summary>
        internal static string ReadText229322Len72()
        {
            return TextEncoding.GetString(Blob, 229322, 72);
        }
        
        internal static string ReadText226634Len22()
        {
            return TextEncoding.GetString(Blob, 226634, 22);
        }
        
        internal static string ReadText225950Len72()
        {
            return TextEncoding.GetString(Blob, 225950, 72);
        }
        
        internal static string ReadText224382Len24()
        {
            return TextEncoding.GetString(Blob, 224382, 24);
        }
        
        internal static string ReadText223630Len72()
        {
            return TextEncoding.GetString(Blob, 223630, 72);
        }
        
        internal static string ReadText87712Len28()
        {
            return TextEncoding.GetString(Blob, 87712, 28);
        }
        
        internal static string ReadText150992Len72()
        {
            return TextEncoding.GetString(Blob, 150992, 72);
        }
        
        internal static string ReadText216034Len62()
        {
            return TextEncoding.GetString(Blob, 216034, 62);
        }
        
        internal static string ReadText214230Len72()
        {
            return TextEncoding.GetString(Blob, 214230, 72);
        }
        
        /// <summary>
        /// Starts at the same byte as ReadText152502Len48. This accessor stops at 152531, and the
        /// longer one continues through 152549, so 30 leading bytes feed both strings.
        /// </summary>
        internal static string ReadText152502Len30()
        {
            return TextEncoding.GetString(Blob, 152502, 30);
        }
        
        internal static string ReadText211438Len72()
        {
            return TextEncoding.GetString(Blob, 211438, 72);
        }
        
        /// <summary>
        /// 142398 + 38 = 142436, the first byte of ReadText142436Len72. These two adjacent slices
        /// form one unbroken stretch from 142398 to 142507.
        /// </summary>
        internal static string ReadText142398Len38()
        {
            return TextEncoding.GetString(Blob, 142398, 38);
        }
        
        internal static string ReadText209344Len72()
        {
            return TextEncoding.GetString(Blob, 209344, 72);
        }
        
        /// <summary>
        /// Shares its start, 61714, with ReadText61714Len68. This accessor ends at 61757, and the
        /// other goes 24 bytes farther, to 61781, so changing any byte in 61714 through 61757
        /// affects both results.
        /// </summary>
        internal static string ReadText61714Len44()
        {
            return TextEncoding.GetString(Blob, 61714, 44);
        }
        
        internal static string ReadText206564Len72()
        {
            return TextEncoding.GetString(Blob, 206564, 72);
        }
        
        internal static string ReadText204624Len48()
        {
            return TextEncoding.GetString(Blob, 204624, 48);
        }
        
        internal static string ReadText203420Len72()
        {
            return TextEncoding.GetString(Blob, 203420, 72);
        }
        
        internal static string ReadText84746Len22()
        {
            return TextEncoding.GetString(Blob, 84746, 22);
        }
        
        /// <summary>
        /// Ends at 201138, because 201066 + 72 = 201138, and ReadText201138Len28 begins there. The
        /// pair covers 201066 through 201165 in one piece.
        /// </summary>
        internal static string ReadText201066Len72()
        {
            return TextEncoding.GetString(Blob, 201066, 72);
        }
        
        internal static string ReadText198426Len30()
        {
            return TextEncoding.GetString(Blob, 198426, 30);
        }
        
        internal static string ReadText197222Len72()
        {
            return TextEncoding.GetString(Blob, 197222, 72);
        }
        
        /// <summary>
        /// 195582 + 52 = 195634, which is where ReadText195634Len72 starts. A change to the length
        /// here would make the two regions either overlap or leave a gap.
        /// </summary>
        internal static string ReadText195582Len52()
        {
            return TextEncoding.GetString(Blob, 195582, 52);
        }
        
        internal static string ReadText172806Len72()
        {
            return TextEncoding.GetString(Blob, 172806, 72);
        }
        
        internal static string ReadText121216Len26()
        {
            return TextEncoding.GetString(Blob, 121216, 26);
        }
        
        internal static string ReadText170376Len72()
        {
            return TextEncoding.GetString(Blob, 170376, 72);
        }
        
        internal static string ReadText167104Len32()
        {
            return TextEncoding.GetString(Blob, 167104, 32);
        }
        
        internal static string ReadText165502Len72()
        {
            return TextEncoding.GetString(Blob, 165502, 72);
        }
        
        internal static string ReadText163586Len52()
        {
            return TextEncoding.GetString(Blob, 163586, 52);
        }
        
        internal static string ReadText162346Len72()
        {
            return TextEncoding.GetString(Blob, 162346, 72);
        }
        
        /// <summary>
        /// Covers 160540 through 160553, which is 14 bytes. 160540 + 14 = 160554, the start of
        /// ReadText160554Len72, so these two slices are contiguous.
        /// </summary>
        internal static string ReadText160540Len14()
        {
            return TextEncoding.GetString(Blob, 160540, 14);
        }
        
        internal static string ReadText159960Len72()
        {
            return TextEncoding.GetString(Blob, 159960, 72);
        }
        
        internal static string ReadText157896Len24()
        {
            return TextEncoding.GetString(Blob, 157896, 24);
        }
        
        internal static string ReadText214388Len72()
        {
            return TextEncoding.GetString(Blob, 214388, 72);
        }
        
        /// <summary>
        /// Shares its start with ReadText4854Len28 and is also directly preceded by
        /// ReadText4782Len72, which ends at 4782 + 72 = 4854. Bytes 4854 through 4881 are read by
        /// both 4854 accessors, and this one continues to 4887.
        /// </summary>
        internal static string ReadText4854Len34()
        {
            return TextEncoding.GetString(Blob, 4854, 34);
        }
        
        internal static string ReadText153500Len72()
        {
            return TextEncoding.GetString(Blob, 153500, 72);
        }
        
        internal static string ReadText152094Len18()
        {
            return TextEncoding.GetString(Blob, 152094, 18);
        }
        
        internal static string ReadText151490Len72()
        {
            return TextEncoding.GetString(Blob, 151490, 72);
        }
        
        internal static string ReadText148638Len30()
        {
            return TextEncoding.GetString(Blob, 148638, 30);
        }
        
        internal static string ReadText147784Len72()
        {
            return TextEncoding.GetString(Blob, 147784, 72);
        }
        
        /// <summary>
        /// Reads 8 bytes, 133178 through 133185. Only ReadText17780Len6 has a smaller count.
        /// </summary>
        internal static string ReadText133178Len8()
        {
            return TextEncoding.GetString(Blob, 133178, 8);
        }
        
        internal static string ReadText146026Len72()
        {
            return TextEncoding.GetString(Blob, 146026, 72);
        }
        
        internal static string ReadText144214Len30()
        {
            return TextEncoding.GetString(Blob, 144214, 30);
        }
        
        internal static string ReadText143480Len72()
        {
            return TextEncoding.GetString(Blob, 143480, 72);
        }
        
        internal static string ReadText141722Len18()
        {
            return TextEncoding.GetString(Blob, 141722, 18);
        }
        
        internal static string ReadText141326Len72()
        {
            return TextEncoding.GetString(Blob, 141326, 72);
        }
        
        internal static string ReadText239126Len40()
        {
            return TextEncoding.GetString(Blob, 239126, 40);
        }
        
        internal static string ReadText138064Len72()
        {
            return TextEncoding.GetString(Blob, 138064, 72);
        }
        
        /// <summary>
        /// Starts where ReadText33074Len72 ends, because 33074 + 72 = 33146. It then covers 33146
        /// through 33175.
        /// </summary>
        internal static string ReadText33146Len30()
        {
            return TextEncoding.GetString(Blob, 33146, 30);
        }
        
        internal static string ReadText211528Len72()
        {
            return TextEncoding.GetString(Blob, 211528, 72);
        }
        
        internal static string ReadText210002Len58()
        {
            return TextEncoding.GetString(Blob, 210002, 58);
        }
        
        internal static string ReadText134290Len72()
        {
            return TextEncoding.GetString(Blob, 134290, 72);
        }
        
        internal static string ReadText132196Len44()
        {
            return TextEncoding.GetString(Blob, 132196, 44);
        }
        
        internal static string ReadText131446Len72()
        {
            return TextEncoding.GetString(Blob, 131446, 72);
        }
        
        internal static string ReadText129342Len22()
        {
            return TextEncoding.GetString(Blob, 129342, 22);
        }
        
        internal static string ReadText128698Len72()
        {
            return TextEncoding.GetString(Blob, 128698, 72);
        }
        
        internal static string ReadText127278Len44()
        {
            return TextEncoding.GetString(Blob, 127278, 44);
        }
        
        internal static string ReadText126114Len72()
        {
            return TextEncoding.GetString(Blob, 126114, 72);
        }
        
        /// <summary>
        /// Closes the run that begins at 71974. It reads 72082 through 72119, right after
        /// ReadText72010Len72 ends.
        /// </summary>
        internal static string ReadText72082Len38()
        {
            return TextEncoding.GetString(Blob, 72082, 38);
        }
        
        internal static string ReadText120484Len72()
        {
            return TextEncoding.GetString(Blob, 120484, 72);
        }
        
        internal static string ReadText118810Len30()
        {
            return TextEncoding.GetString(Blob, 118810, 30);
        }
        
        internal static string ReadText117800Len72()
        {
            return TextEncoding.GetString(Blob, 117800, 72);
        }
        
        internal static string ReadText115648Len34()
        {
            return TextEncoding.GetString(Blob, 115648, 34);
        }
        
        internal static string ReadText61160Len72()
        {
            return TextEncoding.GetString(Blob, 61160, 72);
        }
        
        internal static string ReadText58808Len24()
        {
            return TextEncoding.GetString(Blob, 58808, 24);
        }
        
        internal static string ReadText112692Len72()
        {
            return TextEncoding.GetString(Blob, 112692, 72);
        }
        
        internal static string ReadText110008Len24()
        {
            return TextEncoding.GetString(Blob, 110008, 24);
        }
        
        internal static string ReadText109400Len72()
        {
            return TextEncoding.GetString(Blob, 109400, 72);
        }
        
        /// <summary>
        /// 107928 + 24 = 107952, the first byte of ReadText107952Len72. The pair covers 107928
        /// through 108023 with nothing skipped.
        /// </summary>
        internal static string ReadText107928Len24()
        {
            return TextEncoding.GetString(Blob, 107928, 24);
        }
        
        internal static string ReadText107472Len72()
        {
            return TextEncoding.GetString(Blob, 107472, 72);
        }
        
        /// <summary>
        /// Begins exactly where ReadText104932Len72 stops, because 104932 + 72 = 105004. It reads
        /// 24 bytes, through 105027.
        /// </summary>
        internal static string ReadText105004Len24()
        {
            return TextEncoding.GetString(Blob, 105004, 24);
        }
        
        internal static string ReadText99574Len72()
        {
            return TextEncoding.GetString(Blob, 99574, 72);
        }
        
        internal static string ReadText97864Len36()
        {
            return TextEncoding.GetString(Blob, 97864, 36);
        }
        
        internal static string ReadText97070Len72()
        {
            return TextEncoding.GetString(Blob, 97070, 72);
        }
        
        /// <summary>
        /// Ends at 95566, because 95540 + 26 = 95566, and ReadText95566Len72 starts at that byte.
        /// The two slices are adjacent in Blob even though they are declared far apart in the
        /// class.
        /// </summary>
        internal static string ReadText95540Len26()
        {
            return TextEncoding.GetString(Blob, 95540, 26);
        }
        
        internal static string ReadText94910Len72()
        {
            return TextEncoding.GetString(Blob, 94910, 72);
        }
        
        internal static string ReadText92896Len58()
        {
            return TextEncoding.GetString(Blob, 92896, 58);
        }
        
        internal static string ReadText91230Len72()
        {
            return TextEncoding.GetString(Blob, 91230, 72);
        }
        
        internal static string ReadText89080Len38()
        {
            return TextEncoding.GetString(Blob, 89080, 38);
        }
        
        internal static string ReadText87974Len72()
        {
            return TextEncoding.GetString(Blob, 87974, 72);
        }
        
        internal static string ReadText86484Len32()
        {
            return TextEncoding.GetString(Blob, 86484, 32);
        }
        
        internal static string ReadText208836Len72()
        {
            return TextEncoding.GetString(Blob, 208836, 72);
        }
        
        internal static string ReadText207150Len38()
        {
            return TextEncoding.GetString(Blob, 207150, 38);
        }
        
        internal static string ReadText85366Len72()
        {
            return TextEncoding.GetString(Blob, 85366, 72);
        }
        
        internal static string ReadText83460Len42()
        {
            return TextEncoding.GetString(Blob, 83460, 42);
        }
        
        internal static string ReadText82126Len72()
        {
            return TextEncoding.GetString(Blob, 82126, 72);
        }
        
        /// <summary>
        /// Covers 77778 through 77797. The accessor is static and holds no state, so repeated calls
        /// decode the same bytes each time rather than reusing an earlier string.
        /// </summary>
        internal static string ReadText77778Len20()
        {
            return TextEncoding.GetString(Blob, 77778, 20);
        }
        
        internal static string ReadText74228Len38()
        {
            return TextEncoding.GetString(Blob, 74228, 38);
        }
        
        internal static string ReadText206352Len72()
        {
            return TextEncoding.GetString(Blob, 206352, 72);
        }
        
        internal static string ReadText204186Len26()
        {
            return TextEncoding.GetString(Blob, 204186, 26);
        }
        
        internal static string ReadText72902Len72()
        {
            return TextEncoding.GetString(Blob, 72902, 72);
        }
        
        internal static string ReadText17414Len42()
        {
            return TextEncoding.GetString(Blob, 17414, 42);
        }
        
        internal static string ReadText69356Len72()
        {
            return TextEncoding.GetString(Blob, 69356, 72);
        }
        
        internal static string ReadText67180Len32()
        {
            return TextEncoding.GetString(Blob, 67180, 32);
        }
        
        internal static string ReadText65910Len72()
        {
            return TextEncoding.GetString(Blob, 65910, 72);
        }
        
        internal static string ReadText64340Len22()
        {
            return TextEncoding.GetString(Blob, 64340, 22);
        }
        
        internal static string ReadText63924Len72()
        {
            return TextEncoding.GetString(Blob, 63924, 72);
        }
        
        /// <summary>
        /// The longer of the two slices that start at 61714. It reads 68 bytes, through 61781, and
        /// its first 44 bytes are the same ones ReadText61714Len44 reads.
        /// </summary>
        internal static string ReadText61714Len68()
        {
            return TextEncoding.GetString(Blob, 61714, 68);
        }
        
        internal static string ReadText59706Len72()
        {
            return TextEncoding.GetString(Blob, 59706, 72);
        }
        
        internal static string ReadText57940Len16()
        {
            return TextEncoding.GetString(Blob, 57940, 16);
        }
        
        internal static string ReadText203534Len72()
        {
            return TextEncoding.GetString(Blob, 203534, 72);
        }
        
        /// <summary>
        /// Shares its start with ReadText198548Len48. This one stops after 28 bytes, at 198575,
        /// while the longer one runs to 198595.
        /// </summary>
        internal static string ReadText198548Len28()
        {
            return TextEncoding.GetString(Blob, 198548, 28);
        }
        
        internal static string ReadText4006Len72()
        {
            return TextEncoding.GetString(Blob, 4006, 72);
        }
        
        internal static string ReadText55606Len34()
        {
            return TextEncoding.GetString(Blob, 55606, 34);
        }
        
        internal static string ReadText201304Len72()
        {
            return TextEncoding.GetString(Blob, 201304, 72);
        }
        
        internal static string ReadText198548Len48()
        {
            return TextEncoding.GetString(Blob, 198548, 48);
        }
        
        internal static string ReadText50770Len72()
        {
            return TextEncoding.GetString(Blob, 50770, 72);
        }
        
        internal static string ReadText49196Len28()
        {
            return TextEncoding.GetString(Blob, 49196, 28);
        }
        
        internal static string ReadText48308Len72()
        {
            return TextEncoding.GetString(Blob, 48308, 72);
        }
        
        /// <summary>
        /// Starts right after ReadText45688Len72, because 45688 + 72 = 45760. It then reads 24
        /// bytes, through 45783.
        /// </summary>
        internal static string ReadText45760Len24()
        {
            return TextEncoding.GetString(Blob, 45760, 24);
        }
        
        internal static string ReadText45206Len72()
        {
            return TextEncoding.GetString(Blob, 45206, 72);
        }
        
        internal static string ReadText43662Len22()
        {
            return TextEncoding.GetString(Blob, 43662, 22);
        }
        
        internal static string ReadText34942Len72()
        {
            return TextEncoding.GetString(Blob, 34942, 72);
        }
        
        internal static string ReadText32440Len40()
        {
            return TextEncoding.GetString(Blob, 32440, 40);
        }
        
        /// <summary>
        /// 28046 + 72 = 28118, where ReadText28118Len72 starts. Together the two cover 144 bytes,
        /// 28046 through 28189, in one run.
        /// </summary>
        internal static string ReadText28046Len72()
        {
            return TextEncoding.GetString(Blob, 28046, 72);
        }
        
        internal static string ReadText224870Len30()
        {
            return TextEncoding.GetString(Blob, 224870, 30);
        }
        
        internal static string ReadText25192Len72()
        {
            return TextEncoding.GetString(Blob, 25192, 72);
        }
        
        internal static string ReadText23226Len38()
        {
            return TextEncoding.GetString(Blob, 23226, 38);
        }
        
        internal static string ReadText22372Len72()
        {
            return TextEncoding.GetString(Blob, 22372, 72);
        }
        
        /// <summary>
        /// Begins where ReadText20464Len72 ends, because 20464 + 72 = 20536. It reads 46 bytes,
        /// through 20581.
        /// </summary>
        internal static string ReadText20536Len46()
        {
            return TextEncoding.GetString(Blob, 20536, 46);
        }
        
        internal static string ReadText19176Len72()
        {
            return TextEncoding.GetString(Blob, 19176, 72);
        }
        
        internal static string ReadText215224Len46()
        {
            return TextEncoding.GetString(Blob, 215224, 46);
        }
        
        internal static string ReadText213840Len72()
        {
            return TextEncoding.GetString(Blob, 213840, 72);
        }
        
        internal static string ReadText211960Len36()
        {
            return TextEncoding.GetString(Blob, 211960, 36);
        }
        
        internal static string ReadText12152Len72()
        {
            return TextEncoding.GetString(Blob, 12152, 72);
        }
        
        internal static string ReadText10408Len34()
        {
            return TextEncoding.GetString(Blob, 10408, 34);
        }
        
        internal static string ReadText9152Len72()
        {
            return TextEncoding.GetString(Blob, 9152, 72);
        }
        
        internal static string ReadText207066Len32()
        {
            return TextEncoding.GetString(Blob, 207066, 32);
        }
        
        internal static string ReadText197056Len72()
        {
            return TextEncoding.GetString(Blob, 197056, 72);
        }
        
        internal static string ReadText195278Len52()
        {
            return TextEncoding.GetString(Blob, 195278, 52);
        }
        
        internal static string ReadText6702Len72()
        {
            return TextEncoding.GetString(Blob, 6702, 72);
        }
        
        internal static string ReadText4898Len46()
        {
            return TextEncoding.GetString(Blob, 4898, 46);
        }
        
        internal static string ReadText3012Len72()
        {
            return TextEncoding.GetString(Blob, 3012, 72);
        }
        
        /// <summary>
        /// Starts right after ReadText201066Len72, at 201138, and reads 28 bytes, ending at 201165.
        /// </summary>
        internal static string ReadText201138Len28()
        {
            return TextEncoding.GetString(Blob, 201138, 28);
        }
        
        /// <summary>
        /// The only slice that starts at the very first byte of Blob. It reads bytes 0 through 71,
        /// so Blob needs at least 72 bytes for it to succeed.
        /// </summary>
        internal static string ReadText0Len72()
        {
            return TextEncoding.GetString(Blob, 0, 72);
        }
        
        internal static string ReadText250658Len64()
        {
            return TextEncoding.GetString(Blob, 250658, 64);
        }
        
        internal static string ReadText175402Len72()
        {
            return TextEncoding.GetString(Blob, 175402, 72);
        }
        
        internal static string ReadText172724Len24()
        {
            return TextEncoding.GetString(Blob, 172724, 24);
        }
        
        internal static string ReadText245676Len72()
        {
            return TextEncoding.GetString(Blob, 245676, 72);
        }
        
        internal static string ReadText243450Len40()
        {
            return TextEncoding.GetString(Blob, 243450, 40);
        }
        
        internal static string ReadText171132Len72()
        {
            return TextEncoding.GetString(Blob, 171132, 72);
        }
        
        internal static string ReadText241090Len36()
        {
            return TextEncoding.GetString(Blob, 241090, 36);
        }
        
        internal static string ReadText239730Len72()
        {
            return TextEncoding.GetString(Blob, 239730, 72);
        }
        
        internal static string ReadText8286Len24()
        {
            return TextEncoding.GetString(Blob, 8286, 24);
        }
        
        internal static string ReadText160330Len72()
        {
            return TextEncoding.GetString(Blob, 160330, 72);
        }
        
        internal static string ReadText232310Len40()
        {
            return TextEncoding.GetString(Blob, 232310, 40);
        }
        
        internal static string ReadText230886Len72()
        {
            return TextEncoding.GetString(Blob, 230886, 72);
        }
        
        /// <summary>
        /// Covers 229124 through 229143. An exception from GetString here would leave no partial
        /// result, because the method returns only a finished string or throws.
        /// </summary>
        internal static string ReadText229124Len20()
        {
            return TextEncoding.GetString(Blob, 229124, 20);
        }
        
        internal static string ReadText228432Len72()
        {
            return TextEncoding.GetString(Blob, 228432, 72);
        }
        
        internal static string ReadText225478Len34()
        {
            return TextEncoding.GetString(Blob, 225478, 34);
        }
        
        internal static string ReadText150700Len72()
        {
            return TextEncoding.GetString(Blob, 150700, 72);
        }
        
        internal static string ReadText222832Len18()
        {
            return TextEncoding.GetString(Blob, 222832, 18);
        }
        
        internal static string ReadText221700Len72()
        {
            return TextEncoding.GetString(Blob, 221700, 72);
        }
        
        /// <summary>
        /// 145730 + 44 = 145774, the first byte of ReadText145774Len72. The two slices cover 145730
        /// through 145845 without a gap.
        /// </summary>
        internal static string ReadText145730Len44()
        {
            return TextEncoding.GetString(Blob, 145730, 44);
        }
        
        internal static string ReadText215812Len72()
        {
            return TextEncoding.GetString(Blob, 215812, 72);
        }
        
        /// <summary>
        /// Ends at 213840, because 213784 + 56 = 213840, and ReadText213840Len72 starts there.
        /// </summary>
        internal static string ReadText213784Len56()
        {
            return TextEncoding.GetString(Blob, 213784, 56);
        }
        
        internal static string ReadText108726Len72()
        {
            return TextEncoding.GetString(Blob, 108726, 72);
        }
        
        internal static string ReadText170326Len24()
        {
            return TextEncoding.GetString(Blob, 170326, 24);
        }
        
        internal static string ReadText209524Len72()
        {
            return TextEncoding.GetString(Blob, 209524, 72);
        }
        
        internal static string ReadText208332Len22()
        {
            return TextEncoding.GetString(Blob, 208332, 22);
        }
        
        internal static string ReadText207524Len72()
        {
            return TextEncoding.GetString(Blob, 207524, 72);
        }
        
        internal static string ReadText205978Len20()
        {
            return TextEncoding.GetString(Blob, 205978, 20);
        }
        
        internal static string ReadText205186Len72()
        {
            return TextEncoding.GetString(Blob, 205186, 72);
        }
        
        internal static string ReadText12550Len32()
        {
            return TextEncoding.GetString(Blob, 12550, 32);
        }
        
        internal static string ReadText167902Len72()
        {
            return TextEncoding.GetString(Blob, 167902, 72);
        }
        
        /// <summary>
        /// Ends where ReadText165684Len72 begins, because 165658 + 26 = 165684. It covers 165658
        /// through 165683.
        /// </summary>
        internal static string ReadText165658Len26()
        {
            return TextEncoding.GetString(Blob, 165658, 26);
        }
        
        internal static string ReadText195634Len72()
        {
            return TextEncoding.GetString(Blob, 195634, 72);
        }
        
        internal static string ReadText118452Len28()
        {
            return TextEncoding.GetString(Blob, 118452, 28);
        }
        
        internal static string ReadText174518Len72()
        {
            return TextEncoding.GetString(Blob, 174518, 72);
        }
        
        /// <summary>
        /// Begins at 171852, right where ReadText171810Len42 ends, since 171810 + 42 = 171852. It
        /// reads 26 bytes, through 171877.
        /// </summary>
        internal static string ReadText171852Len26()
        {
            return TextEncoding.GetString(Blob, 171852, 26);
        }
        
        internal static string ReadText165046Len72()
        {
            return TextEncoding.GetString(Blob, 165046, 72);
        }
        
        internal static string ReadText162900Len56()
        {
            return TextEncoding.GetString(Blob, 162900, 56);
        }
        
        internal static string ReadText171450Len72()
        {
            return TextEncoding.GetString(Blob, 171450, 72);
        }
        
        internal static string ReadText167720Len34()
        {
            return TextEncoding.GetString(Blob, 167720, 34);
        }
        
        internal static string ReadText167014Len72()
        {
            return TextEncoding.GetString(Blob, 167014, 72);
        }
        
        internal static string ReadText164484Len20()
        {
            return TextEncoding.GetString(Blob, 164484, 20);
        }
        
        internal static string ReadText163860Len72()
        {
            return TextEncoding.GetString(Blob, 163860, 72);
        }
        
        internal static string ReadText161870Len44()
        {
            return TextEncoding.GetString(Blob, 161870, 44);
        }
        
        internal static string ReadText158288Len72()
        {
            return TextEncoding.GetString(Blob, 158288, 72);
        }
        
        internal static string ReadText155130Len28()
        {
            return TextEncoding.GetString(Blob, 155130, 28);
        }
        
        internal static string ReadText161344Len72()
        {
            return TextEncoding.GetString(Blob, 161344, 72);
        }
        
        internal static string ReadText96468Len36()
        {
            return TextEncoding.GetString(Blob, 96468, 36);
        }
        
        internal static string ReadText154492Len72()
        {
            return TextEncoding.GetString(Blob, 154492, 72);
        }
        
        internal static string ReadText152874Len46()
        {
            return TextEncoding.GetString(Blob, 152874, 46);
        }
        
        internal static string ReadText28118Len72()
        {
            return TextEncoding.GetString(Blob, 28118, 72);
        }
        
        internal static string ReadText155646Len44()
        {
            return TextEncoding.GetString(Blob, 155646, 44);
        }
        
        internal static string ReadText148132Len72()
        {
            return TextEncoding.GetString(Blob, 148132, 72);
        }
        
        /// <summary>
        /// Reads 70 bytes, 146672 through 146741. It starts where ReadText146648Len24 ends, since
        /// 146648 + 24 = 146672.
        /// </summary>
        internal static string ReadText146672Len70()
        {
            return TextEncoding.GetString(Blob, 146672, 70);
        }
        
        internal static string ReadText144460Len72()
        {
            return TextEncoding.GetString(Blob, 144460, 72);
        }
        
        internal static string ReadText143066Len32()
        {
            return TextEncoding.GetString(Blob, 143066, 32);
        }
        
        internal static string ReadText154262Len72()
        {
            return TextEncoding.GetString(Blob, 154262, 72);
        }
        
        internal static string ReadText152646Len36()
        {
            return TextEncoding.GetString(Blob, 152646, 36);
        }
        
        internal static string ReadText142436Len72()
        {
            return TextEncoding.GetString(Blob, 142436, 72);
        }
        
        /// <summary>
        /// Shares its start with ReadText90992Len48. This accessor covers 90992 through 91023, and
        /// the other continues 16 bytes more, to 91039.
        /// </summary>
        internal static string ReadText90992Len32()
        {
            return TextEncoding.GetString(Blob, 90992, 32);
        }
        
        internal static string ReadText210732Len72()
        {
            return TextEncoding.GetString(Blob, 210732, 72);
        }
        
        internal static string ReadText130588Len72()
        {
            return TextEncoding.GetString(Blob, 130588, 72);
        }
        
        internal static string ReadText128332Len72()
        {
            return TextEncoding.GetString(Blob, 128332, 72);
        }
        
        internal static string ReadText67468Len56()
        {
            return TextEncoding.GetString(Blob, 67468, 56);
        }
        
        internal static string ReadText124982Len72()
        {
            return TextEncoding.GetString(Blob, 124982, 72);
        }
        
        internal static string ReadText123850Len38()
        {
            return TextEncoding.GetString(Blob, 123850, 38);
        }
        
        internal static string ReadText151724Len72()
        {
            return TextEncoding.GetString(Blob, 151724, 72);
        }
        
        internal static string ReadText148852Len30()
        {
            return TextEncoding.GetString(Blob, 148852, 30);
        }
        
        internal static string ReadText148042Len72()
        {
            return TextEncoding.GetString(Blob, 148042, 72);
        }
        
        /// <summary>
        /// 146648 + 24 = 146672, the first byte of ReadText146672Len70. The pair forms one 94-byte
        /// stretch.
        /// </summary>
        internal static string ReadText146648Len24()
        {
            return TextEncoding.GetString(Blob, 146648, 24);
        }
        
        internal static string ReadText119894Len72()
        {
            return TextEncoding.GetString(Blob, 119894, 72);
        }
        
        internal static string ReadText117632Len32()
        {
            return TextEncoding.GetString(Blob, 117632, 32);
        }
        
        internal static string ReadText114262Len72()
        {
            return TextEncoding.GetString(Blob, 114262, 72);
        }
        
        internal static string ReadText112542Len36()
        {
            return TextEncoding.GetString(Blob, 112542, 36);
        }
        
        internal static string ReadText111184Len72()
        {
            return TextEncoding.GetString(Blob, 111184, 72);
        }
        
        internal static string ReadText109166Len28()
        {
            return TextEncoding.GetString(Blob, 109166, 28);
        }
        
        internal static string ReadText108458Len24()
        {
            return TextEncoding.GetString(Blob, 108458, 24);
        }
        
        internal static string ReadText107952Len72()
        {
            return TextEncoding.GetString(Blob, 107952, 72);
        }
        
        internal static string ReadText105640Len32()
        {
            return TextEncoding.GetString(Blob, 105640, 32);
        }
        
        internal static string ReadText104738Len72()
        {
            return TextEncoding.GetString(Blob, 104738, 72);
        }
        
        /// <summary>
        /// Covers 101528 through 101541, which is 14 bytes, one of the shortest slices along with
        /// ReadText160540Len14.
        /// </summary>
        internal static string ReadText101528Len14()
        {
            return TextEncoding.GetString(Blob, 101528, 14);
        }
        
        internal static string ReadText100940Len72()
        {
            return TextEncoding.GetString(Blob, 100940, 72);
        }
        
        internal static string ReadText98784Len22()
        {
            return TextEncoding.GetString(Blob, 98784, 22);
        }
        
        internal static string ReadText37666Len72()
        {
            return TextEncoding.GetString(Blob, 37666, 72);
        }
        
        internal static string ReadText96620Len40()
        {
            return TextEncoding.GetString(Blob, 96620, 40);
        }
        
        internal static string ReadText95654Len72()
        {
            return TextEncoding.GetString(Blob, 95654, 72);
        }
        
        /// <summary>
        /// Ends at 93830, because 93806 + 24 = 93830, which is where ReadText93830Len72 begins.
        /// </summary>
        internal static string ReadText93806Len24()
        {
            return TextEncoding.GetString(Blob, 93806, 24);
        }
        
        internal static string ReadText93190Len72()
        {
            return TextEncoding.GetString(Blob, 93190, 72);
        }
        
        /// <summary>
        /// The longer of the two slices that start at 90992. Its first 32 bytes are the whole of
        /// ReadText90992Len32's region.
        /// </summary>
        internal static string ReadText90992Len48()
        {
            return TextEncoding.GetString(Blob, 90992, 48);
        }
        
        internal static string ReadText87270Len72()
        {
            return TextEncoding.GetString(Blob, 87270, 72);
        }
        
        internal static string ReadText85186Len46()
        {
            return TextEncoding.GetString(Blob, 85186, 46);
        }
        
        internal static string ReadText83792Len72()
        {
            return TextEncoding.GetString(Blob, 83792, 72);
        }
        
        internal static string ReadText81130Len30()
        {
            return TextEncoding.GetString(Blob, 81130, 30);
        }
        
        internal static string ReadText78838Len72()
        {
            return TextEncoding.GetString(Blob, 78838, 72);
        }
        
        internal static string ReadText76272Len56()
        {
            return TextEncoding.GetString(Blob, 76272, 56);
        }
        
        internal static string ReadText74878Len72()
        {
            return TextEncoding.GetString(Blob, 74878, 72);
        }
        
        internal static string ReadText72836Len24()
        {
            return TextEncoding.GetString(Blob, 72836, 24);
        }
        
        internal static string ReadText72010Len72()
        {
            return TextEncoding.GetString(Blob, 72010, 72);
        }
        
        internal static string ReadText70032Len64()
        {
            return TextEncoding.GetString(Blob, 70032, 64);
        }
        
        internal static string ReadText67706Len72()
        {
            return TextEncoding.GetString(Blob, 67706, 72);
        }
        
        internal static string ReadText65476Len36()
        {
            return TextEncoding.GetString(Blob, 65476, 36);
        }
        
        /// <summary>
        /// Ends at 4854, because 4782 + 72 = 4854, so both ReadText4854Len34 and ReadText4854Len28
        /// start on the byte right after this slice.
        /// </summary>
        internal static string ReadText4782Len72()
        {
            return TextEncoding.GetString(Blob, 4782, 72);
        }
        
        internal static string ReadText2104Len32()
        {
            return TextEncoding.GetString(Blob, 2104, 32);
        }
        
        internal static string ReadText61928Len72()
        {
            return TextEncoding.GetString(Blob, 61928, 72);
        }
        
        internal static string ReadText59778Len50()
        {
            return TextEncoding.GetString(Blob, 59778, 50);
        }
        
        internal static string ReadText58332Len72()
        {
            return TextEncoding.GetString(Blob, 58332, 72);
        }
        
        internal static string ReadText56902Len46()
        {
            return TextEncoding.GetString(Blob, 56902, 46);
        }
        
        internal static string ReadText55468Len72()
        {
            return TextEncoding.GetString(Blob, 55468, 72);
        }
        
        internal static string ReadText244362Len32()
        {
            return TextEncoding.GetString(Blob, 244362, 32);
        }
        
        internal static string ReadText202566Len72()
        {
            return TextEncoding.GetString(Blob, 202566, 72);
        }
        
        internal static string ReadText200566Len26()
        {
            return TextEncoding.GetString(Blob, 200566, 26);
        }
        
        internal static string ReadText199136Len72()
        {
            return TextEncoding.GetString(Blob, 199136, 72);
        }
        
        internal static string ReadText50044Len30()
        {
            return TextEncoding.GetString(Blob, 50044, 30);
        }
        
        internal static string ReadText147450Len72()
        {
            return TextEncoding.GetString(Blob, 147450, 72);
        }
        
        internal static string ReadText194458Len54()
        {
            return TextEncoding.GetString(Blob, 194458, 54);
        }
        
        internal static string ReadText223932Len72()
        {
            return TextEncoding.GetString(Blob, 223932, 72);
        }
        
        /// <summary>
        /// The shorter of the two slices at 4854. It reads through 4881, six bytes less than
        /// ReadText4854Len34.
        /// </summary>
        internal static string ReadText4854Len28()
        {
            return TextEncoding.GetString(Blob, 4854, 28);
        }
        
        internal static string ReadText174310Len72()
        {
            return TextEncoding.GetString(Blob, 174310, 72);
        }
        
        internal static string ReadText171810Len42()
        {
            return TextEncoding.GetString(Blob, 171810, 42);
        }
        
        internal static string ReadText170740Len72()
        {
            return TextEncoding.GetString(Blob, 170740, 72);
        }
        
        internal static string ReadText167488Len38()
        {
            return TextEncoding.GetString(Blob, 167488, 38);
        }
        
        internal static string ReadText165684Len72()
        {
            return TextEncoding.GetString(Blob, 165684, 72);
        }
        
        /// <summary>
        /// 163830 + 30 = 163860, which is where ReadText163860Len72 starts, making the two slices
        /// adjacent.
        /// </summary>
        internal static string ReadText163830Len30()
        {
            return TextEncoding.GetString(Blob, 163830, 30);
        }
        
        internal static string ReadText162726Len72()
        {
            return TextEncoding.GetString(Blob, 162726, 72);
        }
        
        internal static string ReadText161078Len22()
        {
            return TextEncoding.GetString(Blob, 161078, 22);
        }
        
        internal static string ReadText160554Len72()
        {
            return TextEncoding.GetString(Blob, 160554, 72);
        }
        
        internal static string ReadText2002Len18()
        {
            return TextEncoding.GetString(Blob, 2002, 18);
        }
        
        internal static string ReadText157920Len72()
        {
            return TextEncoding.GetString(Blob, 157920, 72);
        }
        
        internal static string ReadText154734Len26()
        {
            return TextEncoding.GetString(Blob, 154734, 26);
        }
        
        internal static string ReadText127206Len72()
        {
            return TextEncoding.GetString(Blob, 127206, 72);
        }
        
        /// <summary>
        /// Shares its first 30 bytes with ReadText152502Len30 and then continues through 152549.
        /// </summary>
        internal static string ReadText152502Len48()
        {
            return TextEncoding.GetString(Blob, 152502, 48);
        }
        
        internal static string ReadText145774Len72()
        {
            return TextEncoding.GetString(Blob, 145774, 72);
        }
        
        internal static string ReadText143770Len50()
        {
            return TextEncoding.GetString(Blob, 143770, 50);
        }
        
        internal static string ReadText142870Len72()
        {
            return TextEncoding.GetString(Blob, 142870, 72);
        }
        
        internal static string ReadText141066Len34()
        {
            return TextEncoding.GetString(Blob, 141066, 34);
        }
        
        internal static string ReadText139940Len72()
        {
            return TextEncoding.GetString(Blob, 139940, 72);
        }
        
        internal static string ReadText137820Len46()
        {
            return TextEncoding.GetString(Blob, 137820, 46);
        }
        
        internal static string ReadText103130Len72()
        {
            return TextEncoding.GetString(Blob, 103130, 72);
        }
        
        internal static string ReadText128260Len36()
        {
            return TextEncoding.GetString(Blob, 128260, 36);
        }
        
        internal static string ReadText127514Len72()
        {
            return TextEncoding.GetString(Blob, 127514, 72);
        }
        
        /// <summary>
        /// Ends at 97070, because 97030 + 40 = 97070, the first byte of ReadText97070Len72.
        /// </summary>
        internal static string ReadText97030Len40()
        {
            return TextEncoding.GetString(Blob, 97030, 40);
        }
        
        internal static string ReadText93830Len72()
        {
            return TextEncoding.GetString(Blob, 93830, 72);
        }
        
        internal static string ReadText91872Len60()
        {
            return TextEncoding.GetString(Blob, 91872, 60);
        }
        
        internal static string ReadText119450Len72()
        {
            return TextEncoding.GetString(Blob, 119450, 72);
        }
        
        internal static string ReadText17724Len22()
        {
            return TextEncoding.GetString(Blob, 17724, 22);
        }
        
        internal static string ReadText117430Len72()
        {
            return TextEncoding.GetString(Blob, 117430, 72);
        }
        
        internal static string ReadText115162Len44()
        {
            return TextEncoding.GetString(Blob, 115162, 44);
        }
        
        internal static string ReadText110750Len72()
        {
            return TextEncoding.GetString(Blob, 110750, 72);
        }
        
        internal static string ReadText108890Len30()
        {
            return TextEncoding.GetString(Blob, 108890, 30);
        }
        
        internal static string ReadText75912Len72()
        {
            return TextEncoding.GetString(Blob, 75912, 72);
        }
        
        internal static string ReadText106086Len40()
        {
            return TextEncoding.GetString(Blob, 106086, 40);
        }
        
        internal static string ReadText29378Len72()
        {
            return TextEncoding.GetString(Blob, 29378, 72);
        }
        
        /// <summary>
        /// Has the largest count of any accessor, 78 bytes, covering 27366 through 27443. It is six
        /// bytes longer than the common 72.
        /// </summary>
        internal static string ReadText27366Len78()
        {
            return TextEncoding.GetString(Blob, 27366, 78);
        }
        
        internal static string ReadText104932Len72()
        {
            return TextEncoding.GetString(Blob, 104932, 72);
        }
        
        internal static string ReadText101790Len40()
        {
            return TextEncoding.GetString(Blob, 101790, 40);
        }
        
        internal static string ReadText99888Len72()
        {
            return TextEncoding.GetString(Blob, 99888, 72);
        }
        
        internal static string ReadText98128Len26()
        {
            return TextEncoding.GetString(Blob, 98128, 26);
        }
        
        internal static string ReadText97522Len72()
        {
            return TextEncoding.GetString(Blob, 97522, 72);
        }
        
        internal static string ReadText96082Len20()
        {
            return TextEncoding.GetString(Blob, 96082, 20);
        }
        
        internal static string ReadText137152Len72()
        {
            return TextEncoding.GetString(Blob, 137152, 72);
        }
        
        internal static string ReadText23108Len64()
        {
            return TextEncoding.GetString(Blob, 23108, 64);
        }
        
        internal static string ReadText95566Len72()
        {
            return TextEncoding.GetString(Blob, 95566, 72);
        }
        
        internal static string ReadText93628Len24()
        {
            return TextEncoding.GetString(Blob, 93628, 24);
        }
        
        internal static string ReadText60770Len72()
        {
            return TextEncoding.GetString(Blob, 60770, 72);
        }
        
        internal static string ReadText90816Len36()
        {
            return TextEncoding.GetString(Blob, 90816, 36);
        }
        
        internal static string ReadText21568Len72()
        {
            return TextEncoding.GetString(Blob, 21568, 72);
        }
        
        /// <summary>
        /// Reads 130856 through 130919. Its first 54 bytes are also read by ReadText130856Len54.
        /// </summary>
        internal static string ReadText130856Len64()
        {
            return TextEncoding.GetString(Blob, 130856, 64);
        }
        
        internal static string ReadText89602Len72()
        {
            return TextEncoding.GetString(Blob, 89602, 72);
        }
        
        internal static string ReadText87860Len16()
        {
            return TextEncoding.GetString(Blob, 87860, 16);
        }
        
        internal static string ReadText87552Len72()
        {
            return TextEncoding.GetString(Blob, 87552, 72);
        }
        
        internal static string ReadText85468Len26()
        {
            return TextEncoding.GetString(Blob, 85468, 26);
        }
        
        internal static string ReadText84886Len72()
        {
            return TextEncoding.GetString(Blob, 84886, 72);
        }
        
        internal static string ReadText82638Len30()
        {
            return TextEncoding.GetString(Blob, 82638, 30);
        }
        
        internal static string ReadText48488Len72()
        {
            return TextEncoding.GetString(Blob, 48488, 72);
        }
        
        internal static string ReadText77546Len32()
        {
            return TextEncoding.GetString(Blob, 77546, 32);
        }
        
        internal static string ReadText73114Len72()
        {
            return TextEncoding.GetString(Blob, 73114, 72);
        }
        
        internal static string ReadText70800Len26()
        {
            return TextEncoding.GetString(Blob, 70800, 26);
        }
        
        internal static string ReadText70386Len72()
        {
            return TextEncoding.GetString(Blob, 70386, 72);
        }
        
        internal static string ReadText67778Len26()
        {
            return TextEncoding.GetString(Blob, 67778, 26);
        }
        
        internal static string ReadText35972Len72()
        {
            return TextEncoding.GetString(Blob, 35972, 72);
        }
        
        /// <summary>
        /// Covers 64978 through 64989, which is 12 bytes. At one byte per character that is 12
        /// characters, and at two bytes per character it is 6.
        /// </summary>
        internal static string ReadText64978Len12()
        {
            return TextEncoding.GetString(Blob, 64978, 12);
        }
        
        internal static string ReadText62062Len72()
        {
            return TextEncoding.GetString(Blob, 62062, 72);
        }
        
        internal static string ReadText1938Len36()
        {
            return TextEncoding.GetString(Blob, 1938, 36);
        }
        
        internal static string ReadText58736Len72()
        {
            return TextEncoding.GetString(Blob, 58736, 72);
        }
        
        internal static string ReadText57420Len50()
        {
            return TextEncoding.GetString(Blob, 57420, 50);
        }
        
        internal static string ReadText55742Len72()
        {
            return TextEncoding.GetString(Blob, 55742, 72);
        }
        
        internal static string ReadText22012Len18()
        {
            return TextEncoding.GetString(Blob, 22012, 18);
        }
        
        internal static string ReadText52874Len72()
        {
            return TextEncoding.GetString(Blob, 52874, 72);
        }
        
        internal static string ReadText50258Len36()
        {
            return TextEncoding.GetString(Blob, 50258, 36);
        }
        
        internal static string ReadText49392Len72()
        {
            return TextEncoding.GetString(Blob, 49392, 72);
        }
        
        internal static string ReadText46904Len42()
        {
            return TextEncoding.GetString(Blob, 46904, 42);
        }
        
        /// <summary>
        /// 45688 + 72 = 45760, the start of ReadText45760Len24, so the two slices join without a
        /// gap.
        /// </summary>
        internal static string ReadText45688Len72()
        {
            return TextEncoding.GetString(Blob, 45688, 72);
        }
        
        /// <summary>
        /// Reads 70 bytes from 44114, ending at 44183. With ReadText146672Len70, it is one of only
        /// two slices of that size.
        /// </summary>
        internal static string ReadText44114Len70()
        {
            return TextEncoding.GetString(Blob, 44114, 70);
        }
        
        internal static string ReadText42256Len72()
        {
            return TextEncoding.GetString(Blob, 42256, 72);
        }
        
        internal static string ReadText8312Len42()
        {
            return TextEncoding.GetString(Blob, 8312, 42);
        }
        
        internal static string ReadText38742Len72()
        {
            return TextEncoding.GetString(Blob, 38742, 72);
        }
        
        internal static string ReadText37162Len22()
        {
            return TextEncoding.GetString(Blob, 37162, 22);
        }
        
        internal static string ReadText36144Len72()
        {
            return TextEncoding.GetString(Blob, 36144, 72);
        }
        
        internal static string ReadText33662Len20()
        {
            return TextEncoding.GetString(Blob, 33662, 20);
        }
        
        /// <summary>
        /// Ends at 17414, because 17342 + 72 = 17414, where ReadText17414Len42 starts.
        /// </summary>
        internal static string ReadText17342Len72()
        {
            return TextEncoding.GetString(Blob, 17342, 72);
        }
        
        internal static string ReadText15044Len64()
        {
            return TextEncoding.GetString(Blob, 15044, 64);
        }
        
        /// <summary>
        /// Runs from 33074 through 33145. ReadText33146Len30 picks up at the very next byte.
        /// </summary>
        internal static string ReadText33074Len72()
        {
            return TextEncoding.GetString(Blob, 33074, 72);
        }
        
        internal static string ReadText31406Len18()
        {
            return TextEncoding.GetString(Blob, 31406, 18);
        }
        
        internal static string ReadText30404Len72()
        {
            return TextEncoding.GetString(Blob, 30404, 72);
        }
        
        internal static string ReadText27836Len72()
        {
            return TextEncoding.GetString(Blob, 27836, 72);
        }
        
        internal static string ReadText26222Len24()
        {
            return TextEncoding.GetString(Blob, 26222, 24);
        }
        
        internal static string ReadText245578Len72()
        {
            return TextEncoding.GetString(Blob, 245578, 72);
        }
        
        /// <summary>
        /// 23184 + 42 = 23226, the first byte of ReadText23226Len38. ReadText23108Len64 ends at
        /// 23172, leaving bytes 23172 through 23183 before this slice unread by either of those
        /// two.
        /// </summary>
        internal static string ReadText23184Len42()
        {
            return TextEncoding.GetString(Blob, 23184, 42);
        }
        
        internal static string ReadText242170Len72()
        {
            return TextEncoding.GetString(Blob, 242170, 72);
        }
        
        internal static string ReadText13282Len72()
        {
            return TextEncoding.GetString(Blob, 13282, 72);
        }
        
        internal static string ReadText11414Len48()
        {
            return TextEncoding.GetString(Blob, 11414, 48);
        }
        
        /// <summary>
        /// Ends at 20536, because 20464 + 72 = 20536, so ReadText20536Len46 follows immediately.
        /// </summary>
        internal static string ReadText20464Len72()
        {
            return TextEncoding.GetString(Blob, 20464, 72);
        }
        
        internal static string ReadText17838Len28()
        {
            return TextEncoding.GetString(Blob, 17838, 28);
        }
        
        internal static string ReadText16948Len72()
        {
            return TextEncoding.GetString(Blob, 16948, 72);
        }
        
        internal static string ReadText14700Len28()
        {
            return TextEncoding.GetString(Blob, 14700, 28);
        }
        
        internal static string ReadText13854Len72()
        {
            return TextEncoding.GetString(Blob, 13854, 72);
        }
        
        internal static string ReadText11972Len46()
        {
            return TextEncoding.GetString(Blob, 11972, 46);
        }
        
        internal static string ReadText10776Len72()
        {
            return TextEncoding.GetString(Blob, 10776, 72);
        }
        
        /// <summary>
        /// The longer of the two slices that start at 8704. It reads through 8749, and its first 20
        /// bytes are shared with ReadText8704Len20.
        /// </summary>
        internal static string ReadText8704Len46()
        {
            return TextEncoding.GetString(Blob, 8704, 46);
        }
        
        /// <summary>
        /// Reads 7564 through 7635. Being declared last says nothing about where the slice lies in
        /// Blob. ReadText250894Len48 reaches the farthest byte.
        /// </summary>
        internal static string ReadText7564Len72()
        {
            return TextEncoding.GetString(Blob, 7564, 72);
        }
    }
}
