/*
 * Builds one byte buffer of UTF-16 text and hands out fixed slices of it as strings. The static
 * constructor takes an embedded byte array and XORs it in place with bytes of the executing
 * assembly's public key. It then expands the result through a header-driven decompressor into
 * PackedData. Each accessor decodes a hard-coded offset and byte count from that buffer with
 * TextEncoding. Decompression runs DecompressInto, which reads sizes via ReadCompressedLength and
 * ReadDecompressedLength and then either copies the payload as stored or expands it with
 * DecompressLzBlock. ReadLittleEndianUInt and CopyBytes are the byte-level helpers every stage
 * shares.
 */
namespace App
{
			internal sealed partial class ResourceStrings
			{
				/// <summary>
				/// Holds the decompressed text of every fragment. It is assigned once in the static
				/// constructor and only read afterwards. A slice whose offset plus count runs past
				/// its length makes GetString throw ArgumentOutOfRangeException.
				/// </summary>
				internal static readonly byte[] PackedData;
				/// <summary>
				/// Every offset and length used below is even, so each slice starts and ends on
				/// whole two-byte UTF-16 code units and decodes without a split character.
				/// </summary>
				internal static readonly System.Text.Encoding TextEncoding;
				/// <summary>
				/// Each accessor decodes its slice again on every call and caches nothing, so each
				/// call allocates a new string. Here 90 bytes yield 45 characters.
				/// </summary>
				internal static string TextFragment1()
				{
					return TextEncoding.GetString(PackedData, 4996, 90);
				}
				internal static string TextFragment2()
				{
					return TextEncoding.GetString(PackedData, 1252, 24);
				}
				internal static string TextFragment3()
				{
					return TextEncoding.GetString(PackedData, 250, 24);
				}
				internal static string TextFragment4()
				{
					return TextEncoding.GetString(PackedData, 6204, 8);
				}
				internal static string TextFragment5()
				{
					return TextEncoding.GetString(PackedData, 5982, 32);
				}
				internal static string TextFragment6()
				{
					return TextEncoding.GetString(PackedData, 4464, 10);
				}
				internal static string TextFragment7()
				{
					return TextEncoding.GetString(PackedData, 3884, 16);
				}
				internal static string TextFragment8()
				{
					return TextEncoding.GetString(PackedData, 3338, 8);
				}
				internal static string TextFragment9()
				{
					return TextEncoding.GetString(PackedData, 2830, 8);
				}
				internal static string TextFragment10()
				{
					return TextEncoding.GetString(PackedData, 2726, 10);
				}
				internal static string TextFragment11()
				{
					return TextEncoding.GetString(PackedData, 2352, 20);
				}
				internal static string TextFragment12()
				{
					return TextEncoding.GetString(PackedData, 1276, 66);
				}
				internal static string TextFragment13()
				{
					return TextEncoding.GetString(PackedData, 3370, 126);
				}
				internal static string TextFragment14()
				{
					return TextEncoding.GetString(PackedData, 5776, 44);
				}
				internal static string TextFragment15()
				{
					return TextEncoding.GetString(PackedData, 4310, 60);
				}
				internal static string TextFragment16()
				{
					return TextEncoding.GetString(PackedData, 2008, 212);
				}
				internal static string TextFragment17()
				{
					return TextEncoding.GetString(PackedData, 3284, 54);
				}
				internal static string TextFragment18()
				{
					return TextEncoding.GetString(PackedData, 1048, 98);
				}
				/// <summary>
				/// Starts at the same offset as TextFragment18 but reads only 34 of its 98 bytes,
				/// so the result is the first 17 of that string's 49 characters.
				/// </summary>
				internal static string TextFragment19()
				{
					return TextEncoding.GetString(PackedData, 1048, 34);
				}
				internal static string TextFragment20()
				{
					return TextEncoding.GetString(PackedData, 3554, 44);
				}
				internal static string TextFragment21()
				{
					return TextEncoding.GetString(PackedData, 5562, 48);
				}
				internal static string TextFragment22()
				{
					return TextEncoding.GetString(PackedData, 3900, 214);
				}
				internal static string TextFragment23()
				{
					// The only slice that begins at byte 0. It returns the first 23 characters of
					// the buffer.
					return TextEncoding.GetString(PackedData, 0, 46);
				}
				internal static string TextFragment24()
				{
					return TextEncoding.GetString(PackedData, 2372, 48);
				}
				internal static string TextFragment25()
				{
					return TextEncoding.GetString(PackedData, 5308, 12);
				}
				internal static string TextFragment26()
				{
					return TextEncoding.GetString(PackedData, 4948, 48);
				}
				internal static string TextFragment27()
				{
					return TextEncoding.GetString(PackedData, 2988, 220);
				}
				internal static string TextFragment28()
				{
					return TextEncoding.GetString(PackedData, 6698, 40);
				}
				internal static string TextFragment29()
				{
					return TextEncoding.GetString(PackedData, 238, 12);
				}
				internal static string TextFragment30()
				{
					// Bytes 240–241 lie inside TextFragment29's range of 238–250. The result is
					// therefore the second character of that string.
					return TextEncoding.GetString(PackedData, 240, 2);
				}
				internal static string TextFragment31()
				{
					return TextEncoding.GetString(PackedData, 1780, 40);
				}
				internal static string TextFragment32()
				{
					return TextEncoding.GetString(PackedData, 4726, 78);
				}
				internal static string TextFragment33()
				{
					return TextEncoding.GetString(PackedData, 142, 66);
				}
				internal static string TextFragment34()
				{
					return TextEncoding.GetString(PackedData, 3208, 76);
				}
				internal static string TextFragment35()
				{
					return TextEncoding.GetString(PackedData, 5394, 72);
				}
				internal static string TextFragment36()
				{
					return TextEncoding.GetString(PackedData, 3800, 50);
				}
				internal static string TextFragment37()
				{
					return TextEncoding.GetString(PackedData, 1820, 108);
				}
				internal static string TextFragment38()
				{
					return TextEncoding.GetString(PackedData, 5086, 42);
				}
				internal static string TextFragment39()
				{
					return TextEncoding.GetString(PackedData, 3496, 58);
				}
				internal static string TextFragment40()
				{
					return TextEncoding.GetString(PackedData, 1176, 76);
				}
				internal static string TextFragment41()
				{
					return TextEncoding.GetString(PackedData, 4580, 68);
				}
				internal static string TextFragment42()
				{
					return TextEncoding.GetString(PackedData, 770, 114);
				}
				internal static string TextFragment43()
				{
					return TextEncoding.GetString(PackedData, 6576, 66);
				}
				internal static string TextFragment44()
				{
					return TextEncoding.GetString(PackedData, 4370, 94);
				}
				internal static string TextFragment45()
				{
					return TextEncoding.GetString(PackedData, 2420, 138);
				}
				internal static string TextFragment46()
				{
					return TextEncoding.GetString(PackedData, 5710, 66);
				}
				internal static string TextFragment47()
				{
					// A 2-byte slice decodes to exactly one UTF-16 code unit, as do the other
					// 2-byte accessors.
					return TextEncoding.GetString(PackedData, 448, 2);
				}
				internal static string TextFragment48()
				{
					return TextEncoding.GetString(PackedData, 1668, 54);
				}
				internal static string TextFragment49()
				{
					return TextEncoding.GetString(PackedData, 5320, 18);
				}
				internal static string TextFragment50()
				{
					return TextEncoding.GetString(PackedData, 5626, 80);
				}
				internal static string TextFragment51()
				{
					return TextEncoding.GetString(PackedData, 2838, 86);
				}
				internal static string TextFragment52()
				{
					return TextEncoding.GetString(PackedData, 4474, 106);
				}
				internal static string TextFragment53()
				{
					return TextEncoding.GetString(PackedData, 884, 2);
				}
				internal static string TextFragment54()
				{
					return TextEncoding.GetString(PackedData, 988, 60);
				}
				internal static string TextFragment55()
				{
					return TextEncoding.GetString(PackedData, 274, 42);
				}
				internal static string TextFragment56()
				{
					return TextEncoding.GetString(PackedData, 5706, 4);
				}
				internal static string TextFragment57()
				{
					return TextEncoding.GetString(PackedData, 5496, 66);
				}
				internal static string TextFragment58()
				{
					return TextEncoding.GetString(PackedData, 5128, 60);
				}
				internal static string TextFragment59()
				{
					return TextEncoding.GetString(PackedData, 610, 2);
				}
				internal static string TextFragment60()
				{
					return TextEncoding.GetString(PackedData, 6142, 52);
				}
				internal static string TextFragment61()
				{
					return TextEncoding.GetString(PackedData, 2570, 52);
				}
				internal static string TextFragment62()
				{
					return TextEncoding.GetString(PackedData, 654, 26);
				}
				internal static string TextFragment63()
				{
					// Shares offset 654 with TextFragment62 and reads 18 of its 26 bytes, so it
					// returns that string's first 9 characters.
					return TextEncoding.GetString(PackedData, 654, 18);
				}
				internal static string TextFragment64()
				{
					return TextEncoding.GetString(PackedData, 5894, 20);
				}
				internal static string TextFragment65()
				{
					// Offset 2012 is 4 bytes into TextFragment16's range, which starts at 2008.
					// This returns the third character of that string.
					return TextEncoding.GetString(PackedData, 2012, 2);
				}
				internal static string TextFragment66()
				{
					return TextEncoding.GetString(PackedData, 5188, 18);
				}
				internal static string TextFragment67()
				{
					return TextEncoding.GetString(PackedData, 5866, 28);
				}
				internal static string TextFragment68()
				{
					return TextEncoding.GetString(PackedData, 6438, 26);
				}
				internal static string TextFragment69()
				{
					return TextEncoding.GetString(PackedData, 1146, 30);
				}
				internal static string TextFragment70()
				{
					return TextEncoding.GetString(PackedData, 114, 28);
				}
				internal static string TextFragment71()
				{
					return TextEncoding.GetString(PackedData, 5820, 46);
				}
				internal static string TextFragment72()
				{
					return TextEncoding.GetString(PackedData, 1722, 58);
				}
				internal static string TextFragment73()
				{
					return TextEncoding.GetString(PackedData, 6386, 52);
				}
				internal static string TextFragment74()
				{
					return TextEncoding.GetString(PackedData, 4804, 34);
				}
				internal static string TextFragment75()
				{
					return TextEncoding.GetString(PackedData, 108, 2);
				}
				internal static string TextFragment76()
				{
					return TextEncoding.GetString(PackedData, 3346, 24);
				}
				internal static string TextFragment77()
				{
					return TextEncoding.GetString(PackedData, 2622, 44);
				}
				internal static string TextFragment78()
				{
					return TextEncoding.GetString(PackedData, 5338, 56);
				}
				internal static string TextFragment79()
				{
					return TextEncoding.GetString(PackedData, 5914, 68);
				}
				internal static string TextFragment80()
				{
					return TextEncoding.GetString(PackedData, 916, 2);
				}
				internal static string TextFragment81()
				{
					return TextEncoding.GetString(PackedData, 4838, 18);
				}
				internal static string TextFragment82()
				{
					return TextEncoding.GetString(PackedData, 4170, 84);
				}
				internal static string TextFragment83()
				{
					return TextEncoding.GetString(PackedData, 918, 70);
				}
				internal static string TextFragment84()
				{
					return TextEncoding.GetString(PackedData, 1436, 76);
				}
				internal static string TextFragment85()
				{
					return TextEncoding.GetString(PackedData, 112, 2);
				}
				internal static string TextFragment86()
				{
					return TextEncoding.GetString(PackedData, 2666, 60);
				}
				internal static string TextFragment87()
				{
					return TextEncoding.GetString(PackedData, 6642, 56);
				}
				internal static string TextFragment88()
				{
					return TextEncoding.GetString(PackedData, 6464, 112);
				}
				internal static string TextFragment89()
				{
					return TextEncoding.GetString(PackedData, 46, 68);
				}
				internal static string TextFragment90()
				{
					return TextEncoding.GetString(PackedData, 680, 90);
				}
				internal static string TextFragment91()
				{
					return TextEncoding.GetString(PackedData, 1928, 80);
				}
				internal static string TextFragment92()
				{
					return TextEncoding.GetString(PackedData, 2744, 74);
				}
				internal static string TextFragment93()
				{
					return TextEncoding.GetString(PackedData, 2220, 60);
				}
				internal static string TextFragment94()
				{
					// This slice ends at byte 6782 (6738 + 44), the furthest any accessor reaches.
					// The decompressed buffer must be at least that long for every accessor to
					// work.
					return TextEncoding.GetString(PackedData, 6738, 44);
				}
				internal static string TextFragment95()
				{
					return TextEncoding.GetString(PackedData, 1616, 52);
				}
				internal static string TextFragment96()
				{
					return TextEncoding.GetString(PackedData, 1342, 94);
				}
				internal static string TextFragment97()
				{
					return TextEncoding.GetString(PackedData, 6014, 114);
				}
				internal static string TextFragment98()
				{
					return TextEncoding.GetString(PackedData, 4856, 92);
				}
				internal static string TextFragment99()
				{
					return TextEncoding.GetString(PackedData, 1512, 104);
				}
				internal static string TextFragment100()
				{
					return TextEncoding.GetString(PackedData, 3850, 34);
				}
				internal static string TextFragment101()
				{
					return TextEncoding.GetString(PackedData, 4648, 78);
				}
				internal static string TextFragment102()
				{
					return TextEncoding.GetString(PackedData, 6128, 14);
				}
				internal static string TextFragment103()
				{
					return TextEncoding.GetString(PackedData, 5610, 16);
				}
				internal static string TextFragment104()
				{
					return TextEncoding.GetString(PackedData, 6344, 42);
				}
				internal static string TextFragment105()
				{
					return TextEncoding.GetString(PackedData, 3644, 156);
				}
				internal static string TextFragment106()
				{
					return TextEncoding.GetString(PackedData, 2558, 12);
				}
				internal static string TextFragment107()
				{
					return TextEncoding.GetString(PackedData, 2818, 12);
				}
				internal static string TextFragment108()
				{
					return TextEncoding.GetString(PackedData, 496, 158);
				}
				internal static string TextFragment109()
				{
					return TextEncoding.GetString(PackedData, 6212, 132);
				}
				internal static string TextFragment110()
				{
					return TextEncoding.GetString(PackedData, 6194, 10);
				}
				internal static string TextFragment111()
				{
					return TextEncoding.GetString(PackedData, 2978, 10);
				}
				internal static string TextFragment112()
				{
					return TextEncoding.GetString(PackedData, 2736, 8);
				}
				internal static string TextFragment113()
				{
					return TextEncoding.GetString(PackedData, 3598, 46);
				}
				internal static string TextFragment114()
				{
					return TextEncoding.GetString(PackedData, 450, 46);
				}
				internal static string TextFragment115()
				{
					return TextEncoding.GetString(PackedData, 316, 132);
				}
				internal static string TextFragment116()
				{
					return TextEncoding.GetString(PackedData, 4114, 56);
				}
				internal static string TextFragment117()
				{
					return TextEncoding.GetString(PackedData, 4254, 56);
				}
				internal static string TextFragment118()
				{
					return TextEncoding.GetString(PackedData, 5206, 58);
				}
				internal static string TextFragment119()
				{
					return TextEncoding.GetString(PackedData, 886, 30);
				}
				internal static string TextFragment120()
				{
					return TextEncoding.GetString(PackedData, 208, 30);
				}
				internal static string TextFragment121()
				{
					return TextEncoding.GetString(PackedData, 5466, 30);
				}
				internal static string TextFragment122()
				{
					return TextEncoding.GetString(PackedData, 2280, 72);
				}
				internal static string TextFragment123()
				{
					return TextEncoding.GetString(PackedData, 2924, 54);
				}
				internal static string TextFragment124()
				{
					return TextEncoding.GetString(PackedData, 5264, 44);
				}
				/// <summary>
				/// The runtime runs this once, before the first accessor touches either field. If
				/// unmasking or decompression throws here, every later use of the class raises
				/// TypeInitializationException.
				/// </summary>
				static ResourceStrings()
				{
					// The literal array is created here and passed straight in.
					// UnmaskAndDecompress overwrites it byte by byte, so no other code ever sees
					// it in its masked form.
					PackedData = UnmaskAndDecompress(new byte[] { 3, 87, 11, 0, 4, 254, 26, 0, 148
						, 0, 0, 128, 142, 75, 0, 110, 0, 82, 0, 97, 82, 63, 65, 88, 0, 96
						, 0, 32, 1, 114, 1, 101, 0, 85, 0, 117, 28, 243, 0, 116, 212, 116
						, 0, 111, 66, 211, 85, 212, 0, 79, 56, 110, 82, 105, 121, 100, 184
						, 101, 0, 98, 185, 101, 57, 6, 161, 233, 23, 127, 80, 41, 90, 47, 
						132, 179, 219, 84, 161, 167, 1, 248, 98, 169, 197, 197, 246, 213
						, 190, 226, 254, 248, 120, 54, 102, 178, 27, 173, 166, 50, 115, 111
						, 121, 65, 182, 83, 159, 213, 243, 77, 147, 220, 125, 157, 68, 38
						, 9, 175, 117, 185, 237, 59, 34, 229, 45, 101, 239, 159, 70, 150, 
						120, 181, 2, 109, 117, 130, 109, 10, 133, 108, 105, 2, 103, 211, 
						2, 83, 88, 94, 144, 142, 69, 213, 74, 67, 73, 7, 105, 0, 98, 80, 
						48, 0, 53, 197, 2, 54, 4, 8, 93, 85, 55, 46, 0, 48, 12, 3, 32, 0, 
						93, 53, 2, 142, 88, 32, 193, 183, 10, 130, 41, 101, 96, 3, 102, 
						33, 167, 9, 75, 77, 160, 33, 51, 90, 225, 106, 217, 162, 160, 161
						, 25, 238, 146, 73, 170, 133, 176, 123, 198, 255, 239, 176, 254, 
						120, 94, 159, 133, 230, 45, 105, 26, 126, 26, 119, 175, 104, 149, 
						231, 50, 38, 151, 244, 120, 188, 67, 47, 42, 142, 154, 160, 158, 
						235, 208, 133, 126, 40, 23, 223, 108, 142, 6, 116, 114, 193, 5, 
						10, 232, 34, 66, 105, 113, 3, 104, 66, 111, 0, 102, 60, 116, 0, 
						58, 227, 97, 168, 4, 2, 35, 134, 100, 105, 128, 2, 101, 36, 109, 
						112, 120, 128, 76, 105, 150, 6, 17, 32, 207, 1, 111, 121, 4, 142, 
						213, 184, 223, 63, 216, 51, 32, 69, 1, 111, 145, 32, 176, 6, 160, 
						86, 125, 74, 177, 53, 146, 61, 30, 221, 85, 7, 252, 200, 74, 236, 
						68, 167, 105, 105, 73, 236, 55, 154, 248, 155, 30, 147, 124, 9, 
						109, 214, 166, 16, 240, 253, 24, 154, 211, 91, 26, 144, 251, 181, 
						152, 184, 136, 156, 68, 104, 113, 193, 56, 171, 245, 29, 82, 212, 
						16, 244, 99, 25, 118, 112, 57, 64, 0, 47, 245, 129, 114, 169, 150, 
						109, 32, 100, 183, 0, 102, 16, 166, 45, 117, 193, 81, 5, 20, 132, 
						217, 97, 1, 1, 7, 152, 86, 144, 114, 229, 9, 115, 29, 133, 97, 65, 
						151, 101, 138, 55, 104, 74, 69, 136, 114, 174, 7, 32, 74, 85, 6, 
						65, 129, 6, 14, 75, 111, 0, 15, 79, 32, 214, 110, 42, 179, 224, 
						72, 175, 122, 179, 219, 12, 153, 139, 129, 240, 200, 48, 21, 46, 
						90, 210, 134, 245, 86, 247, 80, 30, 39, 155, 141, 237, 143, 46, 25
						, 176, 118, 65, 68, 152, 186, 38, 175, 37, 157, 78, 75, 155, 99, 
						84, 118, 238, 205, 159, 64, 46, 251, 28, 28, 179, 127, 153, 90, 
						240, 4, 34, 64, 150, 106, 6, 92, 134, 246, 6, 27, 32, 223, 7, 82, 
						41, 3, 50, 142, 10, 187, 86, 71, 55, 118, 69, 2, 142, 168, 50, 
						171, 169, 42, 228, 62, 194, 99, 41, 1, 6, 235, 83, 41, 2, 103, 
						243, 171, 125, 255, 29, 4, 101, 82, 3, 24, 50, 6, 26, 134, 5, 151
						, 179, 15, 190, 29, 189, 27, 104, 96, 44, 235, 80, 241, 234, 222, 
						34, 151, 174, 64, 156, 68, 15, 233, 84, 221, 27, 176, 148, 20, 
						200, 125, 169, 110, 155, 13, 148, 160, 17, 29, 157, 182, 12, 68, 
						79, 105, 104, 110, 255, 31, 170, 119, 196, 65, 167, 68, 52, 101, 
						161, 184, 251, 80, 221, 126, 48, 120, 189, 141, 230, 112, 69, 2, 
						142, 121, 134, 170, 190, 212, 134, 251, 134, 19, 102, 17, 3, 99, 
						61, 10, 134, 133, 61, 112, 55, 134, 31, 6, 17, 87, 49, 2, 142, 
						132, 75, 177, 11, 233, 93, 214, 250, 138, 51, 120, 33, 14, 9, 224
						, 4, 99, 117, 3, 6, 89, 85, 78, 55, 28, 81, 152, 6, 3, 134, 47, 
						103, 150, 225, 204, 110, 186, 240, 68, 28, 224, 26, 223, 76, 0, 
						192, 159, 149, 51, 152, 102, 138, 250, 171, 56, 130, 88, 47, 254, 
						146, 6, 73, 252, 28, 223, 103, 79, 58, 182, 198, 71, 95, 56, 21, 
						143, 77, 153, 86, 174, 27, 64, 77, 46, 237, 123, 171, 250, 5, 178, 
						55, 20, 116, 149, 153, 254, 149, 105, 47, 142, 28, 130, 110, 134, 
						23, 231, 65, 3, 97, 22, 103, 193, 18, 6, 12, 131, 93, 5, 232, 186,
						 95, 5, 146, 166, 76, 1, 79, 1, 66, 18, 8, 134, 52, 118, 169, 3, 
						30, 213, 55, 2, 38, 6, 67, 161, 22, 115, 69, 9, 134, 114, 85, 126,
						 87, 161, 13, 111, 19, 105, 4, 84, 249, 165, 97, 112, 43, 200, 70
						, 3, 199, 163, 192, 142, 209, 54, 35, 160, 159, 45, 129, 2, 254, 
						80, 129, 31, 141, 35, 168, 127, 6, 175, 156, 123, 214, 160, 32, 
						176, 147, 176, 198, 10, 95, 27, 8, 55, 37, 210, 154, 29, 155, 13, 
						68, 110, 253, 123, 8, 191, 157, 119, 186, 128, 118, 37, 54, 8, 163
						, 209, 34, 54, 72, 82, 43, 162, 250, 211, 201, 5, 6, 84, 67, 138
						, 31, 114, 236, 84, 72, 89, 89, 69, 93, 249, 3, 116, 48, 90, 249
						, 12, 97, 137, 60, 101, 0, 83, 168, 80, 201, 151, 111, 169, 7, 115
						, 155, 3, 11, 220, 33, 6, 15, 220, 147, 54, 134, 184, 219, 134, 
						237, 63, 161, 135, 86, 200, 134, 26, 141, 203, 70, 201, 10, 157, 
						155, 101, 199, 162, 92, 28, 178, 200, 103, 105, 240, 50, 43, 163
						, 187, 86, 247, 121, 121, 69, 131, 15, 120, 189, 34, 187, 13, 230
						, 198, 22, 223, 59, 152, 157, 35, 159, 222, 106, 180, 71, 204, 93
						, 100, 158, 39, 107, 187, 166, 183, 180, 7, 119, 156, 0, 22, 4, 
						162, 24, 109, 116, 244, 57, 1, 159, 152, 5, 134, 48, 112, 0, 134, 
						213, 42, 20, 99, 195, 81, 124, 49, 88, 189, 6, 150, 191, 44, 152
						, 3, 110, 36, 61, 209, 7, 99, 169, 215, 73, 6, 81, 27, 108, 4, 69
						, 0, 120, 173, 4, 6, 108, 85, 91, 55, 30, 119, 0, 22, 11, 87, 168
						, 1, 196, 253, 16, 16, 232, 68, 68, 94, 18, 57, 230, 133, 158, 173
						, 241, 27, 166, 39, 236, 142, 146, 179, 149, 143, 80, 55, 111, 94
						, 79, 149, 99, 67, 240, 152, 38, 11, 230, 193, 219, 56, 101, 158, 
						85, 152, 202, 17, 26, 251, 146, 86, 70, 233, 93, 116, 158, 234, 
						87, 200, 33, 123, 248, 177, 102, 214, 44, 45, 4, 116, 133, 130, 
						11, 128, 147, 14, 223, 107, 146, 4, 139, 240, 1, 162, 18, 91, 248
						, 86, 190, 201, 54, 198, 142, 166, 135, 21, 10, 12, 4, 15, 116, 5
						, 162, 194, 134, 30, 18, 41, 14, 65, 38, 2, 65, 1, 25, 34, 65, 6, 
						38, 93, 68, 167, 67, 36, 89, 8, 10, 22, 5, 109, 119, 101, 21, 46, 
						226, 64, 135, 40, 141, 198, 219, 118, 153, 78, 27, 127, 157, 222, 
						156, 161, 107, 228, 190, 210, 231, 180, 51, 54, 119, 148, 111, 242
						, 173, 61, 19, 5, 253, 198, 111, 223, 150, 152, 157, 45, 237, 194, 
						208, 170, 64, 69, 103, 249, 173, 202, 80, 159, 80, 23, 99, 60, 120
						, 25, 219, 240, 140, 178, 10, 139, 130, 132, 190, 15, 223, 140, 9
						, 65, 103, 17, 134, 15, 6, 212, 219, 150, 82, 228, 30, 222, 247, 
						2, 70, 134, 51, 11, 183, 4, 32, 21, 27, 134, 65, 244, 217, 7, 42, 
						200, 150, 224, 0, 20, 11, 0, 4, 42, 146, 91, 88, 249, 47, 96, 18, 
						130, 94, 6, 87, 6, 145, 104, 247, 111, 16, 217, 181, 198, 209, 223
						, 109, 136, 111, 44, 31, 47, 120, 236, 73, 167, 170, 244, 87, 171
						, 22, 44, 237, 66, 59, 114, 54, 6, 13, 164, 103, 114, 85, 34, 182
						, 75, 58, 92, 111, 233, 222, 170, 25, 232, 56, 156, 73, 39, 98, 
						129, 242, 160, 184, 227, 104, 166, 61, 35, 124, 148, 197, 243, 6
						, 101, 71, 89, 3, 134, 72, 219, 152, 1, 101, 0, 144, 65, 6, 51, 6
						, 139, 247, 255, 168, 134, 74, 231, 9, 130, 162, 134, 26, 110, 16
						, 24, 6, 55, 14, 141, 31, 144, 8, 14, 113, 134, 21, 134, 15, 9, 
						68, 4, 91, 84, 6, 182, 222, 24, 37, 55, 11, 178, 8, 101, 56, 19, 
						101, 18, 86, 193, 169, 29, 91, 107, 52, 83, 146, 183, 172, 39, 115
						, 201, 74, 36, 82, 113, 126, 225, 52, 232, 186, 113, 169, 222, 165
						, 7, 199, 158, 127, 124, 67, 40, 74, 5, 135, 67, 39, 88, 159, 23
						, 210, 31, 181, 205, 167, 110, 9, 19, 99, 233, 28, 10, 114, 158, 
						237, 77, 115, 116, 57, 148, 111, 241, 91, 32, 12, 6, 23, 27, 104
						, 1, 18, 5, 113, 209, 13, 137, 204, 7, 72, 93, 9, 77, 59, 88, 122
						, 11, 6, 15, 26, 4, 101, 49, 5, 248, 174, 219, 255, 49, 4, 179, 
						201, 47, 131, 4, 243, 1, 128, 124, 158, 68, 6, 240, 111, 33, 73, 
						245, 53, 58, 106, 15, 101, 217, 47, 32, 240, 5, 32, 20, 48, 47, 
						186, 70, 247, 111, 220, 184, 201, 46, 175, 49, 159, 14, 68, 154, 
						233, 114, 109, 143, 245, 57, 90, 186, 70, 118, 248, 107, 0, 62, 
						163, 225, 0, 85, 93, 187, 63, 12, 45, 133, 240, 58, 149, 195, 123
						, 155, 73, 175, 111, 166, 138, 183, 219, 186, 66, 145, 25, 121, 
						240, 122, 110, 167, 4, 47, 174, 11, 162, 139, 119, 5, 178, 6, 22
						, 36, 38, 235, 15, 11, 64, 32, 187, 80, 94, 197, 75, 55, 39, 95, 
						100, 7, 77, 249, 14, 11, 254, 45, 11, 152, 12, 139, 230, 6, 175, 
						108, 4, 187, 81, 247, 221, 11, 68, 33, 27, 134, 90, 12, 16, 42, 
						134, 186, 6, 66, 96, 209, 2, 142, 72, 108, 197, 3, 54, 67, 183, 
						24, 146, 208, 202, 54, 213, 201, 1, 211, 147, 1, 38, 70, 75, 214, 
						181, 41, 85, 122, 244, 113, 104, 225, 0, 58, 162, 19, 10, 43, 187
						, 46, 203, 95, 58, 230, 200, 160, 157, 117, 246, 235, 151, 191, 41
						, 141, 43, 167, 59, 144, 70, 185, 126, 20, 43, 134, 23, 64, 168, 
						127, 2, 4, 130, 240, 11, 124, 147, 104, 41, 7, 128, 224, 75, 192
						, 12, 96, 80, 11, 210, 93, 35, 17, 6, 180, 14, 175, 64, 169, 8, 
						100, 49, 5, 114, 169, 29, 240, 48, 255, 127, 189, 213, 134, 100, 
						25, 20, 14, 219, 190, 2, 54, 239, 4, 67, 217, 5, 130, 142, 139, 
						201, 0, 135, 43, 253, 1, 19, 32, 110, 70, 166, 74, 164, 150, 171, 
						61, 150, 195, 181, 146, 73, 143, 104, 228, 43, 168, 220, 195, 93
						, 15, 113, 121, 120, 144, 0, 218, 174, 43, 155, 133, 132, 7, 211
						, 80, 218, 58, 202, 112, 208, 203, 166, 192, 189, 202, 28, 211, 
						92, 55, 74, 13, 65, 186, 240, 122, 120, 254, 0, 198, 12, 75, 1, 
						6, 15, 108, 4, 99, 142, 167, 134, 104, 141, 108, 6, 32, 169, 32, 
						117, 138, 53, 88, 217, 55, 11, 52, 8, 190, 27, 27, 161, 17, 11, 
						108, 15, 155, 198, 138, 158, 30, 154, 46, 139, 22, 7, 114, 145, 
						1, 114, 125, 16, 27, 188, 85, 186, 110, 123, 243, 11, 178, 11, 6, 
						75, 45, 39, 114, 5, 96, 187, 102, 204, 87, 158, 149, 180, 42, 76, 
						83, 139, 157, 116, 30, 97, 130, 93, 172, 203, 170, 83, 212, 129, 
						127, 53, 159, 26, 146, 55, 102, 16, 87, 184, 78, 250, 18, 38, 150
						, 143, 117, 155, 131, 247, 150, 89, 157, 98, 189, 3, 170, 90, 159
						, 141, 11, 112, 153, 8, 34, 228, 112, 47, 138, 121, 71, 213, 133
						, 111, 57, 130, 11, 122, 11, 13, 12, 6, 117, 105, 33, 11, 232, 64
						, 61, 56, 45, 14, 33, 59, 34, 12, 83, 64, 43, 80, 55, 224, 9, 178
						, 31, 6, 180, 223, 16, 10, 112, 151, 9, 11, 150, 16, 47, 28, 19, 
						212, 207, 10, 111, 7, 42, 113, 17, 10, 144, 13, 250, 24, 204, 164
						, 96, 81, 98, 182, 72, 172, 184, 1, 35, 146, 138, 19, 27, 94, 42, 
						181, 253, 117, 0, 160, 144, 122, 189, 118, 36, 117, 75, 15, 112, 
						160, 73, 82, 25, 182, 66, 196, 189, 230, 129, 243, 96, 138, 48, 
						29, 232, 187, 55, 124, 15, 81, 39, 156, 144, 76, 183, 83, 124, 119
						, 164, 245, 242, 134, 206, 117, 255, 170, 95, 253, 185, 151, 11, 
						142, 9, 152, 5, 11, 186, 11, 162, 4, 22, 246, 125, 36, 26, 92, 15
						, 65, 73, 11, 134, 168, 11, 6, 32, 101, 169, 1, 243, 113, 11, 10, 
						128, 119, 2, 11, 1, 6, 67, 235, 24, 1, 75, 252, 85, 55, 114, 96, 
						8, 11, 216, 18, 174, 132, 85, 37, 247, 31, 181, 200, 198, 41, 82, 
						216, 151, 208, 38, 147, 166, 194, 90, 169, 68, 198, 235, 192, 37, 
						170, 176, 130, 187, 58, 251, 122, 17, 108, 147, 143, 111, 16, 193, 
						189, 41, 138, 223, 54, 199, 234, 38, 159, 172, 18, 241, 72, 175, 
						171, 65, 53, 144, 190, 175, 39, 185, 67, 248, 106, 148, 237, 250
						, 158, 147, 39, 10, 188, 243, 217, 6, 154, 230, 191, 251, 216, 181
						, 134, 246, 134, 54, 150, 98, 84, 49, 122, 43, 8, 10, 24, 73, 128
						, 3, 74, 118, 12, 34, 55, 113, 14, 70, 6, 52, 18, 227, 11, 130, 
						2, 4, 54, 121, 233, 37, 11, 154, 93, 88, 159, 55, 59, 166, 16, 85
						, 0, 1, 106, 176, 163, 97, 10, 165, 112, 75, 86, 92, 236, 138, 210
						, 162, 187, 165, 150, 98, 168, 220, 246, 236, 0, 41, 176, 144, 122
						, 186, 238, 243, 35, 159, 1, 23, 161, 28, 113, 15, 235, 138, 205
						, 50, 56, 155, 192, 204, 145, 206, 188, 6, 148, 33, 225, 115, 64
						, 219, 179, 254, 119, 161, 88, 203, 67, 250, 242, 250, 11, 82, 19
						, 11, 16, 134, 190, 27, 215, 152, 134, 8, 0, 166, 134, 236, 11, 
						22, 5, 95, 137, 132, 244, 58, 6, 20, 11, 48, 17, 134, 240, 134, 
						17, 162, 27, 115, 237, 197, 105, 185, 183, 6, 109, 100, 21, 192, 
						13, 134, 77, 69, 81, 4, 89, 193, 82, 55, 54, 223, 32, 1, 26, 2, 
						13, 87, 31, 108, 121, 122, 167, 70, 161, 95, 71, 225, 210, 45, 
						248, 241, 21, 134, 170, 37, 60, 191, 91, 176, 81, 155, 100, 177, 
						94, 131, 86, 251, 186, 247, 135, 103, 109, 11, 148, 64, 251, 89, 
						173, 234, 134, 100, 153, 237, 224, 149, 116, 33, 29, 206, 67, 167
						, 10, 157, 23, 183, 90, 17, 175, 144, 0, 72, 14, 171, 123, 93, 251
						, 142, 151, 134, 150, 134, 47, 11, 68, 7, 98, 0, 106, 141, 1, 11, 
						168, 86, 247, 183, 97, 101, 1, 27, 151, 9, 31, 115, 11, 180, 5, 
						32, 157, 132, 99, 65, 157, 11, 18, 4, 13, 206, 5, 98, 10, 142, 46
						, 193, 104, 85, 56, 55, 41, 130, 25, 23, 3, 114, 1, 22, 89, 76, 
						119, 0, 26, 190, 173, 246, 192, 10, 217, 80, 19, 219, 74, 142, 
						212, 44, 86, 54, 92, 209, 255, 152, 88, 164, 83, 76, 118, 180, 
						61, 252, 209, 101, 228, 10, 182, 248, 201, 63, 131, 157, 230, 31
						, 63, 194, 31, 34, 73, 193, 114, 156, 162, 168, 184, 242, 51, 32
						, 125, 121, 6, 151, 0, 126, 5, 47, 70, 17, 119, 10, 183, 68, 47, 
						237, 127, 251, 95, 0, 6, 208, 117, 13, 13, 6, 110, 88, 167, 56, 
						76, 21, 4, 134, 13, 85, 160, 7, 43, 56, 10, 100, 23, 130, 24, 6, 
						191, 11, 126, 11, 136, 93, 134, 147, 6, 46, 134, 26, 212, 85, 207
						, 94, 11, 174, 8, 105, 48, 7, 10, 138, 181, 71, 50, 10, 182, 102
						, 68, 203, 143, 47, 213, 218, 70, 183, 198, 239, 81, 21, 119, 228
						, 199, 169, 152, 252, 80, 230, 254, 222, 120, 157, 16, 210, 160, 
						92, 43, 2, 155, 60, 199, 66, 32, 149, 93, 190, 159, 187, 119, 92
						, 64, 39, 190, 121, 80, 170, 248, 147, 208, 170, 115, 232, 121, 
						180, 49, 229, 27, 152, 5, 6, 39, 249, 177, 5, 170, 189, 27, 52, 
						2, 132, 12, 155, 204, 35, 119, 241, 90, 232, 158, 107, 189, 130, 
						169, 142, 217, 69, 11, 185, 11, 40, 4, 134, 132, 160, 241, 11, 
						146, 64, 11, 72, 19, 41, 28, 4, 11, 50, 12, 11, 14, 65, 50, 152, 
						5, 2, 68, 99, 216, 13, 33, 19, 248, 97, 16, 79, 183, 23, 209, 
						177, 146, 215, 138, 52, 250, 113, 8, 150, 206, 46, 97, 224, 112
						, 167, 186, 187, 170, 176, 120, 242, 126, 209, 99, 240, 239, 241
						, 21, 141, 229, 70, 178, 207, 167, 149, 156, 71, 153, 167, 25, 
						239, 66, 69, 103 });
					// Encoding.Unicode is UTF-16 little-endian, the encoding whose
					// two-bytes-per-unit layout the accessor offsets assume.
					TextEncoding = System.Text.Encoding.Unicode;
				}

				/// <summary>
				/// Unmasks data in place, sizes an output array from the unmasked header, and
				/// decompresses into it. The caller's array is changed as a side effect.
				/// </summary>
				internal static byte[] UnmaskAndDecompress(byte[] data)
				{
					// The mask comes from the running assembly's strong-name public key. The same
					// input therefore gives different bytes under a different key.
					byte[] key =
						System.Reflection.Assembly.GetExecutingAssembly().GetName().GetPublicKey();
					// The cast keeps only the low 8 bits of the key length, and the index
					// expression below works on that byte value.
					byte keyLength = (byte)key.Length;
					int index;
					// XOR is its own inverse, so this same loop would turn unmasked bytes back
					// into masked ones.
					for (index = 0; index < data.Length; index++)
					{
						// The key position is the low byte of the data index ANDed with the
						// complement of keyLength. With a 160-byte key the complement's low byte
						// is 95, so data index 300 (low byte 44) uses key[44 & 95] = key[12].
						// Positions never exceed that complement byte, so with that key they stay
						// within 0–95.
						data[index] = (byte)(data[index] ^ key[(byte)(~keyLength & (byte)index)]);
					}
					// The size is read only after the loop above, because the header bytes are
					// masked too and give meaningful sizes only once XORed back.
					byte[] result = new byte[ReadDecompressedLength(data, 0)];
					// DecompressInto returns the byte count it wrote, but that count comes from
					// the same header that sized result, so it is not needed here.
					DecompressInto(data, 0, result, 0);
					return result;
				}

				/// <summary>
				/// Assembles count bytes (1–4) in little-endian order, lowest byte first. For
				/// example, bytes 0x34, 0x12 with count 2 give 0x1234 = 4660.
				/// </summary>
				internal static uint ReadLittleEndianUInt(byte[] data, int offset, int count)
				{
					// Each case reads exactly count bytes, so a read near the end of the array
					// throws IndexOutOfRangeException if fewer bytes remain.
					switch (count)
					{
						case 4:
						{
							return data[offset] + ((uint)data[offset + 1] << 8) + ((uint)data[offset + 2] << 16) + ((uint)data[
								offset + 3] << 24);
						}

						case 3:
						{
							return data[offset] + ((uint)data[offset + 1] << 8) + ((uint)data[offset + 2] << 16);
						}

						case 2:
						{
							return data[offset] + ((uint)data[offset + 1] << 8);
						}

						case 1:
						{
							return data[offset];
						}
					}
					// Any count outside 1–4 reads nothing and yields 0.
					return 0u;
				}

				/// <summary>
				/// Copies one byte at a time from low to high addresses, so overlapping ranges are
				/// handled deliberately.
				/// </summary>
				internal static void CopyBytes(byte[] source, int sourceOffset, byte[] target, int targetOffset, int count)
				{
					// When an LZ match's source trails the destination by less than count, bytes
					// written earlier in this loop are read again. Distance 1 with count 5
					// therefore repeats the previous byte five times, which a copy that treats the
					// source as a snapshot would not produce.
					for (int i = 0; i < count; i++)
					{
						target[targetOffset + i] = source[sourceOffset + i];
					}
				}

				/// <summary>
				/// Returns the uncompressed size from whichever of two header layouts starts at
				/// offset.
				/// </summary>
				internal static int ReadDecompressedLength(byte[] data, int offset)
				{
					// A first 32-bit word equal to this signature marks the long header. Anything
					// else is read as the short header: a flag byte followed by the compressed
					// size and then the uncompressed size.
					if (ReadLittleEndianUInt(data, offset, 4) != 961696590u
						)
					{
						// Bit 1 (value 2) of the flag byte selects 4-byte size fields; otherwise
						// each size is a single byte.
						int sizeWidth = (data[offset] & 2) == 2 ? 4 : 1;
						// The uncompressed size follows the flag byte and the compressed size.
						// With 1-byte fields it is at offset + 2, and with 4-byte fields at offset
						// + 5.
						uint value = ReadLittleEndianUInt(data, offset + sizeWidth + 1, sizeWidth);
						// The mask keeps the low sizeWidth bytes. Width 1 shifts uint.MaxValue
						// right by 24 to give 0xFF, and width 4 shifts by 0 and keeps all bits.
						return (int)(value & (uint.MaxValue >> ((4 - sizeWidth) * 8)));
					}
					// In the long header the uncompressed size is the 32-bit value at byte 12.
					return (int)ReadLittleEndianUInt(data, offset + 12, 4);
				}

				/// <summary>
				/// Mirrors ReadDecompressedLength over the same two layouts but returns the
				/// compressed size field.
				/// </summary>
				internal static int ReadCompressedLength(byte[] data, int offset)
				{
					if (ReadLittleEndianUInt(data, offset, 4) != 961696590u
						)
					{
						int sizeWidth = (data[offset] & 2) == 2 ? 4 : 1;
						// In the short header the compressed size sits directly after the flag
						// byte, at offset + 1.
						uint value = ReadLittleEndianUInt(data, offset + 1, sizeWidth);
						return (int)(value & (uint.MaxValue >> ((4 - sizeWidth) * 8)));
					}
					// In the long header the compressed size is the 32-bit value at byte 8.
					return (int)ReadLittleEndianUInt(data, offset + 8, 4);
				}

				/// <summary>
				/// Expands one LZ stream of length output bytes into target. The stream is a series
				/// of 32-bit control words, each followed by the tokens it governs. Bit 0 of the
				/// control word picks the next item: set means a back-reference or fill token,
				/// clear means a literal byte. After each item the control word shifts right, and
				/// an extra high marker bit shows when it is used up.
				/// </summary>
				internal static void DecompressLzBlock(byte[] source, int sourceOffset, int compressedLength, byte[] target, int targetOffset
					, int length)
				{
					int src = sourceOffset;
					int dst = targetOffset;
					int end = targetOffset + length;
					// Literals are written four bytes at a time. Keeping dst below end − 3 before
					// each such write keeps the four stores inside the output.
					int safeEnd = end - 3;
					// Starting at 1 forces the loop to load a control word before the first token.
					uint control = 1u;
					// An empty stream or empty output leaves target untouched.
					if (compressedLength == 0 || length == 0)
					{
						return;
					}
					// Outputs of three bytes or fewer never enter the main loop. Their bytes are
					// all literals placed after one control word.
					if (dst >= safeEnd)
					{
						// Skips the 4-byte control word that precedes the literals.
						src += 4;
						while (dst < end)
						{
							target[dst++] = source[src++];
						}
						return;
					}
					// The main loop ends only through the break in the literal branch, once dst
					// reaches safeEnd.
					while (true)
					{
						// Only the marker bit remaining means all flags of this control word have
						// been consumed, so the next four bytes are a fresh control word.
						if (control == 1u)
						{
							// The control word is taken as a whole 32-bit value, and its bits are
							// consumed from bit 0 upward.
							control = ReadLittleEndianUInt(source, src, 4);
							src += 4;
						}
						// Four bytes are always peeked, although a token may use only 1–4 (or 7 or
						// 12) of them. The low bits select the form, and src advances by the real
						// token size.
						uint word = ReadLittleEndianUInt(source, src, 4);
						// Back-reference or fill: one control bit is consumed per token, whatever
						// the token's size.
						if ((control & 1u) == 1u)
						{
							control >>= 1;
							uint distance;
							// Low two bits 00 give a 1-byte token: a distance of 0–63 in bits 2–7
							// and a fixed length of 3. For example, byte 0x14 gives distance 5.
							if ((word & 3u) == 0u)
							{
								distance = (word & 255u) >> 2;
								CopyBytes(target, dst - (int)distance, target, dst, 3);
								dst += 3;
								src++;
							}
							else
							{
								// Low bits 01 give a 2-byte token: a distance of up to 16383 in
								// bits 2–15 and a fixed length of 3.
								if ((word & 2u) == 0u)
								{
									// Masking to 16 bits and dropping the two tag bits leaves 14
									// distance bits.
									distance = (word & 65535u) >> 2;
									CopyBytes(target, dst - (int)distance, target, dst, 3);
									dst += 3;
									src += 2;
								}
								else
								{
									uint count;
									// Low bits 10 give a 2-byte token with a variable length. For
									// example, 0x0C8A gives distance 3210 >> 6 = 50 and count
									// ((3210 >> 2) & 15) + 3 = 5.
									if ((word & 1u) == 0u)
									{
										// Distance takes bits 6–15, up to 1023.
										distance = (word & 65535u) >> 6;
										// Bits 2–5 hold the length minus 3, so lengths run 3–18.
										count = (word >> 2 & 15u) + 3u;
										CopyBytes(target, dst - (int)distance, target, dst, (int)count);
										dst += (int)count;
										src += 2;
									}
									else
									{
										// Low bits 011 give a 3-byte token: a distance in bits
										// 8–23 and a length of 3–34 from bits 3–7.
										if ((word & 4u) == 0u)
										{
											// The 24-bit mask limits the token to three bytes, and
											// shifting by 8 leaves a 16-bit distance.
											distance = (word & 16777215u) >> 8;
											// Five bits plus 3 give lengths of 3–34.
											count = (word >> 3 & 31u) + 3u;
											CopyBytes(target, dst - (int)distance, target, dst, (int)count);
											dst += (int)count;
											src += 3;
										}
										else
										{
											// Low bits 0111 give a 4-byte token with a 17-bit
											// distance in bits 15–31 and an 11-bit length field.
											if ((word & 8u) == 0u)
											{
												// A distance of zero is not a real offset here. It
												// signals the extended form, in which count and
												// distance follow as full 32-bit values.
												distance = word >> 15;
												// Short form: a length of 3–2050 from bits 4–14, and
												// the token is four bytes.
												if (distance != 0u)
												{
													count = (word >> 4 & 2047u) + 3u;
													src += 4;
												}
												else
												{
													// Extended form: the 4-byte token is followed by a
													// 32-bit count and a 32-bit distance, 12 bytes in
													// all.
													count = ReadLittleEndianUInt(source, src + 4, 4);
													distance = ReadLittleEndianUInt(source, src + 8, 4);
													src += 12;
												}
												CopyBytes(target, dst - (int)distance, target, dst, (int)count);
												dst += (int)count;
											}
											else
											{
												// Low bits 1111 give a run-fill token: the fill byte
												// is bits 16–23, and no earlier output is read.
												byte fill = (byte)(word >> 16);
												// A 12-bit count gives runs of up to 4095 bytes in
												// the 3-byte form.
												count = word >> 4 & 4095u;
												// A nonzero count means the token is just the 3
												// bytes already peeked.
												if (count != 0u)
												{
													src += 3;
												}
												else
												{
													// A zero count means a 32-bit count follows the
													// 3-byte token, 7 bytes in all.
													count = ReadLittleEndianUInt(source, src + 3, 4);
													src += 7;
												}
												// Writes count copies of the fill byte. Run length
												// is checked against nothing here, so the header
												// sizes must agree with the tokens.
												for (int i = 0; i < count; i++)
												{
													target[dst++] = fill;
												}
											}
										}
									}
								}
							}
						}
						else
						{
							// Copies four source bytes at once, even when fewer are literals. The
							// surplus bytes are overwritten by whatever is decoded next.
							CopyBytes(source, src, target, dst, 4);
							// Bit 0 is known to be clear here, so these four bits are even. Their
							// trailing zeros count how many literal flags come in a row.
							int literalBits = (int)control & 15;
							int shift = 0;
							// The halving finds the lowest set bit among bits 1–3. Bit 1 gives 1
							// literal, bit 2 gives 2, and bit 3 gives 3. All four clear gives 4
							// literals, which matches the 4 bytes copied above.
							if (literalBits % 2 == 0)
							{
								literalBits /= 2;
								if (literalBits % 2 > 0)
								{
									shift = 1;
								}
								else
								{
									literalBits /= 2;
									// For example, control low bits 0100 halve to 10 and then to
									// 1, so shift is 2 and two literals are accepted.
									shift = literalBits % 2 > 0 ? 2 : literalBits == 0 ? 4 : 3;
								}
							}
							// Output, input and control all advance by the same number of accepted
							// literals, one flag per byte.
							dst += shift;
							src += shift;
							control >>= shift;
							// Leaving once dst reaches end − 3 keeps the 4-byte literal writes
							// above from passing the end of the output.
							if (dst >= safeEnd)
							{
								break;
							}
						}
					}
					// The last few bytes are finished one at a time. Each one is treated as a
					// literal and still consumes a control bit.
					while (dst < end)
					{
						// An exhausted control word here is skipped rather than read, because only
						// literals can follow.
						if (control == 1u)
						{
							src += 4;
							// Setting only the top bit allows 31 shifts before the marker value 1
							// is reached again.
							control = 2147483648u;
						}
						if (1 > targetOffset + length - dst)
						{
							return;
						}
						// Copies single bytes, so no write here can pass end.
						target[dst++] = source[src++];
						control >>= 1;
					}
				}

				/// <summary>
				/// Decodes one header at offset and writes the payload into target. It returns the
				/// number of bytes produced, or 0 for an empty result or a header it does not
				/// recognise.
				/// </summary>
				internal static int DecompressInto(byte[] source, int offset, byte[] target, int targetOffset)
				{
					// Both sizes are read before the format is known, because both readers switch
					// on the same signature themselves.
					int compressedLength = ReadCompressedLength(source, offset);
					int length = ReadDecompressedLength(source, offset);
					// A zero uncompressed size means nothing is copied, whichever format follows.
					if (length == 0)
					{
						return 0;
					}
					// Long header: 32 bytes, with sizes at 8 and 12 and a method word at 16.
					if (ReadLittleEndianUInt(source, offset, 4) == 961696590u
						)
					{
						// Only a method word of 1 selects LZ. Any other value is treated as
						// stored, and length bytes are copied as they are.
						if (ReadLittleEndianUInt(source, offset + 16, 4) != 1u)
						{
							// The payload always starts 32 bytes past offset in this layout.
							CopyBytes(source, offset + 32, target, targetOffset, length);
						}
						else
						{
							DecompressLzBlock(source, offset + 32, compressedLength, target, targetOffset, length);
						}
						return length;
					}
					// Short header: only the two low flag bits may be set. If any of the upper six
					// bits is set, the input is rejected and 0 is returned.
					if ((source[offset] & 252) == 0)
					{
						// Bit 1 selects 4-byte size fields, which matches the width logic in both
						// size readers.
						int headerWidth = (source[offset] & 2) == 2 ? 4 : 1;
						// One flag byte plus two size fields gives a header of 3 bytes for 1-byte
						// fields or 9 bytes for 4-byte fields.
						int headerSize = 2 * headerWidth + 1;
						// Bit 0 marks the payload as LZ-compressed. For example, flag 0x03 means
						// 4-byte sizes, a 9-byte header, and LZ decoding.
						if ((source[offset] & 1) == 1)
						{
							DecompressLzBlock(source, offset + headerSize, compressedLength, target, targetOffset, length);
						}
						else
						{
							CopyBytes(source, offset + headerSize, target, targetOffset, length);
						}
						return length;
					}
					// Reached only when neither the signature nor a valid flag byte is found, and
					// target is left untouched.
					return 0;
				}
			}
}
