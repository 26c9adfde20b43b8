namespace Pelvera.DocKIT.UX.View
{
public sealed partial class StringTable
{
    /// <summary>
    /// Each entry passes (Blob, offset, count) to Encoding.GetString. The offset is a byte index
    /// into Blob and the count is a number of bytes, not characters. A null Blob throws
    /// ArgumentNullException, and a slice running past Blob.Length throws
    /// ArgumentOutOfRangeException. Both happen when the entry is called, not when the class loads,
    /// so a bad offset stays hidden until that text is first shown. Nothing is cached here: every
    /// call decodes again and returns a new string. Every offset and count in this file is even,
    /// and new entries should keep to that. Many slices overlap or sit back to back, so before
    /// changing any bytes in the block, check every entry whose range covers them.
    /// </summary>
    internal static string DecodeText0012()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 199858, 50);
    }

    internal static string DecodeText0022()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 198126, 48);
    }

    internal static string DecodeText0032()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 196450, 48);
    }

    internal static string DecodeText0042()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 195166, 40);
    }

    internal static string DecodeText0052()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 194182, 52);
    }

    internal static string DecodeText0062()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 173046, 52);
    }

    internal static string DecodeText0072()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 246988, 50);
    }

    internal static string DecodeText0082()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 113424, 38);
    }

    internal static string DecodeText0092()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 166896, 56);
    }

    internal static string DecodeText0102()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 68350, 24);
    }

    internal static string DecodeText0112()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 68386, 26);
    }

    internal static string DecodeText0122()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 21066, 38);
    }

    internal static string DecodeText0132()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 215616, 38);
    }

    internal static string DecodeText0142()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 86864, 8);
    }

    internal static string DecodeText0152()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 24404, 14);
    }

    internal static string DecodeText0162()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 140954, 12);
    }

    internal static string DecodeText0172()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 140730, 8);
    }

    /// <summary>
    /// This slice sits between DecodeText3982, which ends at 1417, and DecodeText0992, which starts
    /// at 1426. Neither neighbour can grow toward it.
    /// </summary>
    internal static string DecodeText0182()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 1418, 8);
    }

    internal static string DecodeText0192()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 60132, 30);
    }

    internal static string DecodeText0202()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 142508, 24);
    }

    internal static string DecodeText0212()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 220080, 34);
    }

    internal static string DecodeText0222()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 21624, 6);
    }

    /// <summary>
    /// This entry covers bytes 38506..38615. DecodeText0252 (38514..38519) and DecodeText2612
    /// (38522..38589) lie wholly inside this range, so one edit here can alter up to three strings.
    /// </summary>
    internal static string DecodeText0232()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 38506, 110);
    }

    internal static string DecodeText0242()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 150772, 220);
    }

    /// <summary>
    /// This slice is nested in DecodeText0232. It starts 8 bytes after that entry's offset (38514 -
    /// 38506) and ends at 38519, well before that entry's last byte, 38615.
    /// </summary>
    internal static string DecodeText0252()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 38514, 6);
    }

    internal static string DecodeText0262()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 156538, 54);
    }

    internal static string DecodeText0272()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 94960, 6);
    }

    internal static string DecodeText0282()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 4016, 4);
    }

    internal static string DecodeText0292()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 143958, 16);
    }

    internal static string DecodeText0302()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 164376, 78);
    }

    internal static string DecodeText0312()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 232984, 38);
    }

    /// <summary>
    /// This entry reads 160 bytes, 162038..162197, and DecodeText1432 begins at 162198.
    /// </summary>
    internal static string DecodeText0322()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 162038, 160);
    }

    internal static string DecodeText0332()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 154760, 20);
    }

    internal static string DecodeText0342()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 249116, 82);
    }

    internal static string DecodeText0352()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 246876, 40);
    }

    internal static string DecodeText0362()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 245386, 60);
    }

    internal static string DecodeText0372()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 165574, 52);
    }

    internal static string DecodeText0382()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 7216, 8);
    }

    internal static string DecodeText0392()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 1114, 4);
    }

    internal static string DecodeText0402()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 5048, 14);
    }

    internal static string DecodeText0412()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 250284, 42);
    }

    internal static string DecodeText0422()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 13832, 22);
    }

    internal static string DecodeText0432()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 62816, 76);
    }

    internal static string DecodeText0442()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 197184, 38);
    }

    internal static string DecodeText0452()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 54770, 54);
    }

    /// <summary>
    /// This is one of the four 2-byte slices in this file, the smallest count used here. The others
    /// are DecodeText0612, DecodeText2602 and DecodeText4022.
    /// </summary>
    internal static string DecodeText0462()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 78, 2);
    }

    internal static string DecodeText0472()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 198404, 22);
    }

    internal static string DecodeText0482()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 126874, 36);
    }

    /// <summary>
    /// This entry reads 201448..201497, and DecodeText2692 begins at 201498.
    /// </summary>
    internal static string DecodeText0492()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 201448, 50);
    }

    /// <summary>
    /// This entry reads 17198..17237. DecodeText0592 reads 17222..17229, which lies inside it.
    /// </summary>
    internal static string DecodeText0502()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 17198, 40);
    }

    internal static string DecodeText0512()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 69168, 38);
    }

    internal static string DecodeText0522()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 205664, 16);
    }

    internal static string DecodeText0532()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 205170, 16);
    }

    internal static string DecodeText0542()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 6496, 4);
    }

    internal static string DecodeText0552()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 4736, 4);
    }

    internal static string DecodeText0562()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 7040, 4);
    }

    /// <summary>
    /// This entry reads bytes 508..511. DecodeText3912 reads 510..513, so bytes 510 and 511 belong
    /// to both entries. Neither slice contains the other, so an edit to those two bytes changes the
    /// end of this string and the start of that one.
    /// </summary>
    internal static string DecodeText0572()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 508, 4);
    }

    internal static string DecodeText0582()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 922, 4);
    }

    /// <summary>
    /// This slice is nested in DecodeText0502: it starts 24 bytes in and reads 8 bytes.
    /// </summary>
    internal static string DecodeText0592()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 17222, 8);
    }

    /// <summary>
    /// This entry reads 220026..220079, and DecodeText0212 begins at 220080.
    /// </summary>
    internal static string DecodeText0602()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 220026, 54);
    }

    internal static string DecodeText0612()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 52, 2);
    }

    /// <summary>
    /// These are the first 106 of the 124 bytes read by DecodeText0632 from the same offset. Moving
    /// or re-encoding this slice means changing both entries together.
    /// </summary>
    internal static string DecodeText0622()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 24020, 106);
    }

    /// <summary>
    /// This entry starts at the same offset, 24020, as DecodeText0622 but reads 124 bytes instead
    /// of 106. Its first 106 bytes are exactly the bytes DecodeText0622 decodes. An edit to
    /// 24020..24125 changes both strings, while bytes 24126..24143 belong to this entry alone.
    /// </summary>
    internal static string DecodeText0632()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 24020, 124);
    }

    /// <summary>
    /// This slice is nested in DecodeText0652: it starts 22 bytes in and reads 12 bytes.
    /// </summary>
    internal static string DecodeText0642()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 20260, 12);
    }

    /// <summary>
    /// This entry reads 20238..20293, and DecodeText0642 reads 20260..20271 inside that range. An
    /// edit to those 12 bytes changes both strings.
    /// </summary>
    internal static string DecodeText0652()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 20238, 56);
    }

    internal static string DecodeText0662()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 17988, 6);
    }

    internal static string DecodeText0672()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 80914, 52);
    }

    internal static string DecodeText0682()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 207098, 52);
    }

    internal static string DecodeText0692()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 29910, 44);
    }

    internal static string DecodeText0702()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 224612, 24);
    }

    internal static string DecodeText0712()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 224022, 30);
    }

    internal static string DecodeText0722()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 95182, 20);
    }

    internal static string DecodeText0732()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 221944, 16);
    }

    internal static string DecodeText0742()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 65742, 22);
    }

    internal static string DecodeText0752()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 65266, 18);
    }

    internal static string DecodeText0762()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 226144, 28);
    }

    internal static string DecodeText0772()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 34176, 18);
    }

    internal static string DecodeText0782()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 33292, 18);
    }

    internal static string DecodeText0792()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 251104, 18);
    }

    internal static string DecodeText0802()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 250748, 30);
    }

    internal static string DecodeText0812()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 59118, 22);
    }

    internal static string DecodeText0822()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 249308, 28);
    }

    internal static string DecodeText0832()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 248534, 28);
    }

    internal static string DecodeText0842()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 201664, 38);
    }

    /// <summary>
    /// This slice is the tail of DecodeText0862: it starts 8 bytes later (50014 against 50006) and
    /// ends on the same byte, 50043.
    /// </summary>
    internal static string DecodeText0852()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 50014, 30);
    }

    /// <summary>
    /// This entry reads 50006..50043. DecodeText0852 reads 50014..50043, so both end on the same
    /// byte and that entry's text is the last 30 of these 38 bytes.
    /// </summary>
    internal static string DecodeText0862()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 50006, 38);
    }

    internal static string DecodeText0872()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 113578, 58);
    }

    internal static string DecodeText0882()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 46802, 30);
    }

    internal static string DecodeText0892()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 45912, 30);
    }

    internal static string DecodeText0902()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 45184, 22);
    }

    internal static string DecodeText0912()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 108482, 24);
    }

    internal static string DecodeText0922()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 232442, 34);
    }

    internal static string DecodeText0932()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 39170, 36);
    }

    internal static string DecodeText0942()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 230122, 12);
    }

    internal static string DecodeText0952()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 229842, 18);
    }

    internal static string DecodeText0962()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 159912, 48);
    }

    internal static string DecodeText0972()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 62032, 30);
    }

    internal static string DecodeText0982()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 63476, 14);
    }

    internal static string DecodeText0992()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 1426, 20);
    }

    /// <summary>
    /// This entry reads 2214..2241, and DecodeText1512 starts on the next byte, 2242.
    /// </summary>
    internal static string DecodeText1002()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 2214, 28);
    }

    /// <summary>
    /// This entry reads bytes 2684..2697. DecodeText1022 reads 2688..2697, which are the last 10 of
    /// these bytes.
    /// </summary>
    internal static string DecodeText1012()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 2684, 14);
    }

    /// <summary>
    /// This slice ends where DecodeText1012 ends: 2688 + 10 = 2698 = 2684 + 14. It is the last 10
    /// of that entry's 14 bytes.
    /// </summary>
    internal static string DecodeText1022()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 2688, 10);
    }

    internal static string DecodeText1032()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 67240, 22);
    }

    internal static string DecodeText1042()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 4944, 18);
    }

    /// <summary>
    /// This entry reads 6216..6229, and DecodeText1682 begins at 6230.
    /// </summary>
    internal static string DecodeText1052()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 6216, 14);
    }

    internal static string DecodeText1062()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 5816, 10);
    }

    internal static string DecodeText1072()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 131976, 26);
    }

    internal static string DecodeText1082()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 6774, 22);
    }

    internal static string DecodeText1092()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 71150, 24);
    }

    internal static string DecodeText1102()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 19906, 20);
    }

    internal static string DecodeText1112()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 72876, 26);
    }

    internal static string DecodeText1122()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 9130, 22);
    }

    internal static string DecodeText1132()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 11486, 30);
    }

    internal static string DecodeText1142()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 3760, 26);
    }

    internal static string DecodeText1152()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 13126, 28);
    }

    internal static string DecodeText1162()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 12224, 24);
    }

    internal static string DecodeText1172()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 140764, 42);
    }

    internal static string DecodeText1182()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 221960, 30);
    }

    /// <summary>
    /// This entry starts at the same offset, 3690, as DecodeText2422. That entry reads only the
    /// first 10 of these 26 bytes.
    /// </summary>
    internal static string DecodeText1192()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 3690, 26);
    }

    internal static string DecodeText1202()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 17614, 28);
    }

    internal static string DecodeText1212()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 16734, 24);
    }

    internal static string DecodeText1222()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 22984, 12);
    }

    internal static string DecodeText1232()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 6276, 8);
    }

    internal static string DecodeText1242()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 147618, 22);
    }

    internal static string DecodeText1252()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 22156, 18);
    }

    internal static string DecodeText1262()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 20366, 78);
    }

    internal static string DecodeText1272()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 39038, 16);
    }

    /// <summary>
    /// This entry starts at 48574, directly after the shared end of DecodeText3502 and
    /// DecodeText3732. Moving that earlier slice's end forward would overlap this one.
    /// </summary>
    internal static string DecodeText1282()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 48574, 22);
    }

    /// <summary>
    /// This entry reads 50206..50233, and DecodeText1992 begins at 50234.
    /// </summary>
    internal static string DecodeText1292()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 50206, 28);
    }

    internal static string DecodeText1302()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 203864, 36);
    }

    internal static string DecodeText1312()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 31148, 32);
    }

    internal static string DecodeText1322()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 123388, 42);
    }

    internal static string DecodeText1332()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 31094, 38);
    }

    internal static string DecodeText1342()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 124628, 36);
    }

    internal static string DecodeText1352()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 8976, 32);
    }

    internal static string DecodeText1362()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 62000, 22);
    }

    internal static string DecodeText1372()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 66950, 26);
    }

    /// <summary>
    /// This entry reads 65790..65821, and DecodeText2402 begins on the next byte, 65822. Together
    /// with DecodeText3142 and DecodeText3182, these form one unbroken run, 65790..65873, so
    /// lengthening any of them eats into the next.
    /// </summary>
    internal static string DecodeText1382()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 65790, 32);
    }

    internal static string DecodeText1392()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 65174, 20);
    }

    internal static string DecodeText1402()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 129006, 104);
    }

    internal static string DecodeText1412()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 108546, 6);
    }

    internal static string DecodeText1422()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 40158, 6);
    }

    internal static string DecodeText1432()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 162198, 88);
    }

    /// <summary>
    /// This entry reads 159886..159911, and DecodeText0962 begins at 159912.
    /// </summary>
    internal static string DecodeText1442()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 159886, 26);
    }

    internal static string DecodeText1452()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 107800, 18);
    }

    internal static string DecodeText1462()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 104810, 30);
    }

    internal static string DecodeText1472()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 167086, 18);
    }

    internal static string DecodeText1482()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 1524, 6);
    }

    internal static string DecodeText1492()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 107320, 42);
    }

    /// <summary>
    /// This entry reads 105612..105639. DecodeText1602 reads 105618..105639, the same end, so that
    /// text is contained in this one.
    /// </summary>
    internal static string DecodeText1502()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 105612, 28);
    }

    internal static string DecodeText1512()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 2242, 30);
    }

    internal static string DecodeText1522()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 97826, 38);
    }

    internal static string DecodeText1532()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 119612, 58);
    }

    internal static string DecodeText1542()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 12442, 36);
    }

    internal static string DecodeText1552()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 116626, 36);
    }

    /// <summary>
    /// This slice is the tail of DecodeText1582: it starts 16 bytes later and ends on the same
    /// byte, 74299.
    /// </summary>
    internal static string DecodeText1562()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 74282, 18);
    }

    internal static string DecodeText1572()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 115106, 56);
    }

    /// <summary>
    /// This entry reads 74266..74299. DecodeText1562 reads 74282..74299, the last 18 of these
    /// bytes.
    /// </summary>
    internal static string DecodeText1582()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 74266, 34);
    }

    internal static string DecodeText1592()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 113094, 40);
    }

    /// <summary>
    /// This slice starts 6 bytes after DecodeText1502 (105618 against 105612) and ends on the same
    /// byte, 105639.
    /// </summary>
    internal static string DecodeText1602()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 105618, 22);
    }

    internal static string DecodeText1612()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 110890, 54);
    }

    internal static string DecodeText1622()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 128880, 126);
    }

    internal static string DecodeText1632()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 91098, 98);
    }

    /// <summary>
    /// At 542 bytes (149776..150317), this is the largest slice in this file. A misplaced offset
    /// here shifts the most text at once.
    /// </summary>
    internal static string DecodeText1642()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 149776, 542);
    }

    /// <summary>
    /// This entry reads 168 bytes, 135514..135681, and DecodeText3512 begins at 135682.
    /// </summary>
    internal static string DecodeText1652()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 135514, 168);
    }

    internal static string DecodeText1662()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 163076, 44);
    }

    internal static string DecodeText1672()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 39630, 40);
    }

    internal static string DecodeText1682()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 6230, 44);
    }

    internal static string DecodeText1692()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 5006, 40);
    }

    /// <summary>
    /// This entry reads 167606..167639, and DecodeText2902 starts right after, at 167640.
    /// </summary>
    internal static string DecodeText1702()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 167606, 34);
    }

    internal static string DecodeText1712()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 48984, 30);
    }

    /// <summary>
    /// This entry reads 9108..9129, and DecodeText1122 begins at 9130.
    /// </summary>
    internal static string DecodeText1722()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 9108, 22);
    }

    /// <summary>
    /// This entry reads 172610..172635, and DecodeText2832 begins at 172636.
    /// </summary>
    internal static string DecodeText1732()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 172610, 26);
    }

    internal static string DecodeText1742()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 3428, 22);
    }

    internal static string DecodeText1752()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 171592, 22);
    }

    internal static string DecodeText1762()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 2028, 16);
    }

    internal static string DecodeText1772()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 195390, 22);
    }

    internal static string DecodeText1782()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 194388, 30);
    }

    internal static string DecodeText1792()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 194920, 24);
    }

    internal static string DecodeText1802()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 200214, 18);
    }

    /// <summary>
    /// This entry reads 11720..11737. DecodeText1822 reads 11724..11737, the same end, so its text
    /// is the tail of this one.
    /// </summary>
    internal static string DecodeText1812()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 11720, 18);
    }

    /// <summary>
    /// This slice starts 4 bytes after DecodeText1812 and ends on the same byte, 11737.
    /// </summary>
    internal static string DecodeText1822()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 11724, 14);
    }

    internal static string DecodeText183()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 232690, 46);
    }

    internal static string DecodeText1842()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 196630, 42);
    }

    internal static string DecodeText1852()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 214024, 12);
    }

    internal static string DecodeText1862()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 94326, 44);
    }

    /// <summary>
    /// This entry reads 215590..215615, and DecodeText0132 begins at 215616.
    /// </summary>
    internal static string DecodeText1872()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 215590, 26);
    }

    internal static string DecodeText1882()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 92730, 46);
    }

    internal static string DecodeText1892()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 164732, 46);
    }

    internal static string DecodeText1902()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 211704, 76);
    }

    internal static string DecodeText1912()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 218860, 32);
    }

    internal static string DecodeText1922()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 33602, 32);
    }

    internal static string DecodeText1932()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 103648, 32);
    }

    internal static string DecodeText1942()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 102070, 32);
    }

    internal static string DecodeText1952()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 214730, 26);
    }

    internal static string DecodeText1962()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 219762, 34);
    }

    internal static string DecodeText1972()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 11390, 24);
    }

    /// <summary>
    /// This entry reads 8806..8829, and DecodeText4012 begins at 8830.
    /// </summary>
    internal static string DecodeText1982()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 8806, 24);
    }

    internal static string DecodeText1992()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 50234, 24);
    }

    /// <summary>
    /// This entry reads 206424..206449, and DecodeText4002 begins at 206450.
    /// </summary>
    internal static string DecodeText2002()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 206424, 26);
    }

    internal static string DecodeText2012()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 70774, 26);
    }

    internal static string DecodeText2022()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 68486, 26);
    }

    internal static string DecodeText2032()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 248688, 30);
    }

    internal static string DecodeText2042()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 131536, 24);
    }

    internal static string DecodeText2052()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 242242, 28);
    }

    internal static string DecodeText2062()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 241296, 32);
    }

    internal static string DecodeText2072()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 10714, 62);
    }

    internal static string DecodeText2082()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 78768, 70);
    }

    internal static string DecodeText2092()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 5848, 82);
    }

    internal static string DecodeText2102()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 72330, 46);
    }

    internal static string DecodeText2112()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 70332, 54);
    }

    internal static string DecodeText2122()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 41442, 66);
    }

    internal static string DecodeText2132()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 248004, 62);
    }

    internal static string DecodeText2142()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 245748, 24);
    }

    /// <summary>
    /// This entry reads 61470..61547, and DecodeText2322 begins at 61548 with no gap.
    /// </summary>
    internal static string DecodeText215()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 61470, 78);
    }

    internal static string DecodeText2162()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 241876, 20);
    }

    internal static string DecodeText2172()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 240208, 26);
    }

    internal static string DecodeText2182()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 239402, 24);
    }

    internal static string DecodeText2192()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 55586, 20);
    }

    internal static string DecodeText2202()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 96224, 42);
    }

    internal static string DecodeText2212()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 95236, 72);
    }

    internal static string DecodeText2222()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 93262, 76);
    }

    internal static string DecodeText2232()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 90740, 76);
    }

    internal static string DecodeText2242()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 88732, 66);
    }

    internal static string DecodeText2252()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 24986, 22);
    }

    /// <summary>
    /// This slice is nested in DecodeText2292: it starts 4 bytes in and covers 6 of that entry's 26
    /// bytes.
    /// </summary>
    internal static string DecodeText2262()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 45004, 6);
    }

    internal static string DecodeText2272()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 49224, 90);
    }

    internal static string DecodeText2282()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 46246, 50);
    }

    /// <summary>
    /// This entry reads 45000..45025. DecodeText2262 reads 45004..45009, which lies wholly inside
    /// it.
    /// </summary>
    internal static string DecodeText2292()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 45000, 26);
    }

    internal static string DecodeText2302()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 116174, 40);
    }

    /// <summary>
    /// This entry reads 304 bytes (221090..221393), the second largest slice in this file.
    /// </summary>
    internal static string DecodeText2312()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 221090, 304);
    }

    internal static string DecodeText2322()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 61548, 22);
    }

    internal static string DecodeText2332()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 134490, 64);
    }

    internal static string DecodeText2342()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 64928, 12);
    }

    /// <summary>
    /// This entry reads 144384..144401, and DecodeText3322 begins at 144402.
    /// </summary>
    internal static string DecodeText2352()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 144384, 18);
    }

    internal static string DecodeText2362()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 64608, 44);
    }

    /// <summary>
    /// This entry reads 48776..48817. DecodeText2392 reads 48786..48815, which lies inside it and
    /// stops 2 bytes short of its end.
    /// </summary>
    internal static string DecodeText2372()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 48776, 42);
    }

    internal static string DecodeText2382()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 208406, 20);
    }

    /// <summary>
    /// This slice is nested in DecodeText2372: it starts 10 bytes in, at 48786, and reads 30 bytes,
    /// ending at 48815.
    /// </summary>
    internal static string DecodeText2392()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 48786, 30);
    }

    /// <summary>
    /// This entry reads 65822..65847. It begins right after DecodeText1382 and ends right before
    /// DecodeText3142 and DecodeText3182 start.
    /// </summary>
    internal static string DecodeText2402()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 65822, 26);
    }

    internal static string DecodeText2412()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 75370, 80);
    }

    /// <summary>
    /// This slice is the first 10 of the 26 bytes DecodeText1192 reads from offset 3690. An edit
    /// there changes both strings.
    /// </summary>
    internal static string DecodeText2422()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 3690, 10);
    }

    internal static string DecodeText2432()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 70194, 38);
    }

    internal static string DecodeText2442()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 86058, 34);
    }

    internal static string DecodeText2452()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 85164, 22);
    }

    internal static string DecodeText2462()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 82198, 120);
    }

    internal static string DecodeText2472()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 1334, 6);
    }

    internal static string DecodeText2482()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 97618, 136);
    }

    /// <summary>
    /// This slice starts at offset 2, the lowest offset used in this file, so bytes 0 and 1 of the
    /// block are read by no entry here.
    /// </summary>
    internal static string DecodeText2492()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 2, 4);
    }

    internal static string DecodeText2502()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 94620, 130);
    }

    internal static string DecodeText2512()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 7858, 4);
    }

    internal static string DecodeText2522()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 90548, 122);
    }

    internal static string DecodeText2532()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 109612, 182);
    }

    /// <summary>
    /// This entry reads 105270..105287, and DecodeText2582 begins at 105288.
    /// </summary>
    internal static string DecodeText2542()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 105270, 18);
    }

    internal static string DecodeText2552()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 104712, 26);
    }

    internal static string DecodeText2562()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 103566, 32);
    }

    internal static string DecodeText2572()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 172916, 88);
    }

    internal static string DecodeText2582()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 105288, 34);
    }

    internal static string DecodeText2592()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 103848, 72);
    }

    /// <summary>
    /// This entry reads 112..113. DecodeText3922 starts six bytes later, at 120.
    /// </summary>
    internal static string DecodeText2602()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 112, 2);
    }

    /// <summary>
    /// This entry reads 38522..38589, which sits inside DecodeText0232's 38506..38615. Its bytes
    /// are a part of that longer text and cannot be changed independently.
    /// </summary>
    internal static string DecodeText2612()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 38522, 68);
    }

    internal static string DecodeText2622()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 108650, 76);
    }

    internal static string DecodeText2632()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 21474, 70);
    }

    /// <summary>
    /// This entry reads 97594..97617, and DecodeText2482 (136 bytes) begins at 97618.
    /// </summary>
    internal static string DecodeText2642()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 97594, 24);
    }

    internal static string DecodeText2652()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 113752, 36);
    }

    internal static string DecodeText2662()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 24920, 10);
    }

    internal static string DecodeText2672()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 24854, 4);
    }

    internal static string DecodeText2682()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 204068, 118);
    }

    internal static string DecodeText2692()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 201498, 118);
    }

    internal static string DecodeText2702()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 168028, 14);
    }

    internal static string DecodeText2712()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 196946, 12);
    }

    internal static string DecodeText2722()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 94418, 16);
    }

    internal static string DecodeText2732()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 196340, 12);
    }

    internal static string DecodeText2742()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 15654, 12);
    }

    internal static string DecodeText2752()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 195562, 20);
    }

    internal static string DecodeText2762()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 14644, 16);
    }

    internal static string DecodeText2772()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 194592, 8);
    }

    internal static string DecodeText2782()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 13796, 16);
    }

    internal static string DecodeText2792()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 175384, 18);
    }

    internal static string DecodeText2802()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 12824, 16);
    }

    internal static string DecodeText2812()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 12426, 16);
    }

    internal static string DecodeText2822()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 89188, 16);
    }

    internal static string DecodeText2832()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 172636, 10);
    }

    internal static string DecodeText2842()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 11126, 16);
    }

    internal static string DecodeText2852()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 87876, 24);
    }

    internal static string DecodeText2862()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 9838, 16);
    }

    internal static string DecodeText2872()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 87014, 28);
    }

    internal static string DecodeText2882()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 8530, 16);
    }

    internal static string DecodeText2892()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 167974, 20);
    }

    internal static string DecodeText2902()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 167640, 16);
    }

    internal static string DecodeText2912()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 167208, 14);
    }

    /// <summary>
    /// This entry reads 166880..166895, and DecodeText0092 starts on the next byte, 166896.
    /// </summary>
    internal static string DecodeText2922()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 166880, 16);
    }

    internal static string DecodeText2932()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 83364, 22);
    }

    internal static string DecodeText2942()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 165170, 16);
    }

    internal static string DecodeText2952()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 153414, 16);
    }

    internal static string DecodeText2962()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 4766, 16);
    }

    internal static string DecodeText2972()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 152742, 24);
    }

    internal static string DecodeText2982()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 152220, 16);
    }

    internal static string DecodeText2992()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 2318, 10);
    }

    internal static string DecodeText3002()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 162418, 16);
    }

    internal static string DecodeText3012()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 1478, 40);
    }

    internal static string DecodeText3022()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 75316, 16);
    }

    /// <summary>
    /// This slice ends further into the block than any other entry here: 252194 + 22 = 252216. The
    /// block must hold at least 252216 bytes. The next furthest end is 251122 (DecodeText0792), so
    /// a block between those two sizes fails only this call.
    /// </summary>
    internal static string DecodeText3032()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 252194, 22);
    }

    internal static string DecodeText3042()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 159698, 16);
    }

    internal static string DecodeText3052()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 159044, 10);
    }

    internal static string DecodeText3062()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 146934, 16);
    }

    internal static string DecodeText3072()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 72496, 18);
    }

    internal static string DecodeText3082()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 157040, 16);
    }

    internal static string DecodeText3092()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 14118, 10);
    }

    internal static string DecodeText3102()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 155902, 16);
    }

    internal static string DecodeText3112()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 70458, 18);
    }

    internal static string DecodeText3122()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 70016, 16);
    }

    internal static string DecodeText3132()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 154474, 18);
    }

    /// <summary>
    /// This slice is the first 16 of the 26 bytes DecodeText3182 reads from 65848. DecodeText2402
    /// ends on byte 65847, directly before this start.
    /// </summary>
    internal static string DecodeText3142()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 65848, 16);
    }

    internal static string DecodeText3152()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 67804, 16);
    }

    internal static string DecodeText3162()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 153124, 20);
    }

    internal static string DecodeText3172()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 66756, 16);
    }

    /// <summary>
    /// This entry starts at the same offset as DecodeText3142 (65848) but reads 26 bytes instead of
    /// 16, running to 65873.
    /// </summary>
    internal static string DecodeText3182()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 65848, 26);
    }

    internal static string DecodeText3192()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 151402, 16);
    }

    internal static string DecodeText3202()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 242822, 18);
    }

    internal static string DecodeText3212()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 150420, 16);
    }

    internal static string DecodeText3222()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 242152, 18);
    }

    internal static string DecodeText3232()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 50658, 16);
    }

    internal static string DecodeText3242()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 148114, 18);
    }

    internal static string DecodeText3252()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 216532, 16);
    }

    internal static string DecodeText3262()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 147120, 12);
    }

    internal static string DecodeText3272()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 146968, 16);
    }

    internal static string DecodeText3282()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 146792, 22);
    }

    internal static string DecodeText3292()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 146010, 16);
    }

    internal static string DecodeText3302()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 145714, 16);
    }

    internal static string DecodeText3312()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 145340, 16);
    }

    internal static string DecodeText3322()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 144402, 10);
    }

    internal static string DecodeText3332()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 144244, 16);
    }

    /// <summary>
    /// This slice is the tail of DecodeText3562: 132014 + 8 = 132022 = 132008 + 14.
    /// </summary>
    internal static string DecodeText3342()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 132014, 8);
    }

    internal static string DecodeText3352()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 143686, 16);
    }

    internal static string DecodeText3362()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 235672, 18);
    }

    internal static string DecodeText3372()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 143014, 16);
    }

    internal static string DecodeText3382()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 142624, 12);
    }

    internal static string DecodeText3392()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 55686, 16);
    }

    internal static string DecodeText3402()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 128596, 20);
    }

    internal static string DecodeText3412()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 54894, 16);
    }

    /// <summary>
    /// This entry reads 54016..54033. DecodeText3812 reads 54024..54033, the same end.
    /// </summary>
    internal static string DecodeText3422()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 54016, 18);
    }

    internal static string DecodeText3432()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 140570, 16);
    }

    internal static string DecodeText3442()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 231276, 20);
    }

    internal static string DecodeText3452()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 139124, 16);
    }

    internal static string DecodeText3462()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 50606, 20);
    }

    internal static string DecodeText3472()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 50088, 16);
    }

    /// <summary>
    /// This entry reads 229176..229193, and DecodeText4132 begins at 229194.
    /// </summary>
    internal static string DecodeText3482()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 229176, 18);
    }

    internal static string DecodeText3492()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 136362, 16);
    }

    /// <summary>
    /// This entry reads 48560..48573. DecodeText3732 reads 48566..48573, its last 8 bytes, and
    /// DecodeText1282 starts on the very next byte, 48574.
    /// </summary>
    internal static string DecodeText3502()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 48560, 14);
    }

    internal static string DecodeText3512()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 135682, 16);
    }

    internal static string DecodeText3522()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 134578, 24);
    }

    internal static string DecodeText3532()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 133672, 16);
    }

    internal static string DecodeText3542()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 225178, 28);
    }

    internal static string DecodeText3552()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 45096, 16);
    }

    /// <summary>
    /// This entry reads 132008..132021. DecodeText3342 reads 132014..132021, which are its last 8
    /// bytes.
    /// </summary>
    internal static string DecodeText3562()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 132008, 14);
    }

    internal static string DecodeText3572()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 131816, 16);
    }

    /// <summary>
    /// This entry reads 131518..131535, and DecodeText2042 begins at 131536.
    /// </summary>
    internal static string DecodeText3582()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 131518, 18);
    }

    internal static string DecodeText3592()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 196696, 16);
    }

    internal static string DecodeText3602()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 221586, 12);
    }

    internal static string DecodeText3612()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 129946, 16);
    }

    internal static string DecodeText3622()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 129598, 20);
    }

    internal static string DecodeText3632()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 207926, 16);
    }

    internal static string DecodeText3642()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 128404, 28);
    }

    internal static string DecodeText3652()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 39258, 16);
    }

    internal static string DecodeText3662()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 39068, 6);
    }

    internal static string DecodeText3672()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 127422, 16);
    }

    internal static string DecodeText3682()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 217696, 18);
    }

    internal static string DecodeText3692()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 126428, 12);
    }

    internal static string DecodeText3702()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 126314, 16);
    }

    internal static string DecodeText3712()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 216450, 22);
    }

    internal static string DecodeText3722()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 36216, 16);
    }

    /// <summary>
    /// This slice is the last 8 bytes of DecodeText3502 (48566 + 8 = 48574 = 48560 + 14).
    /// </summary>
    internal static string DecodeText3732()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 48566, 8);
    }

    internal static string DecodeText3742()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 124388, 16);
    }

    internal static string DecodeText3752()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 124100, 18);
    }

    internal static string DecodeText3762()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 123654, 16);
    }

    internal static string DecodeText3772()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 213244, 26);
    }

    internal static string DecodeText3782()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 122314, 16);
    }

    internal static string DecodeText3792()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 121858, 10);
    }

    internal static string DecodeText3802()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 121616, 16);
    }

    /// <summary>
    /// This slice is the last 10 of the 18 bytes read by DecodeText3422.
    /// </summary>
    internal static string DecodeText3812()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 54024, 10);
    }

    internal static string DecodeText3822()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 211140, 16);
    }

    internal static string DecodeText3832()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 210804, 10);
    }

    internal static string DecodeText3842()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 29352, 16);
    }

    internal static string DecodeText3852()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 120114, 16);
    }

    internal static string DecodeText3862()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 209826, 16);
    }

    internal static string DecodeText3872()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 209416, 16);
    }

    internal static string DecodeText3882()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 118208, 34);
    }

    internal static string DecodeText3892()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 117202, 34);
    }

    internal static string DecodeText3902()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 116098, 76);
    }

    /// <summary>
    /// This entry reads 510..513 and shares its first two bytes with DecodeText0572 (508..511).
    /// </summary>
    internal static string DecodeText3912()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 510, 4);
    }

    internal static string DecodeText3922()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 120, 6);
    }

    internal static string DecodeText3932()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 146114, 6);
    }

    internal static string DecodeText3942()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 208376, 10);
    }

    internal static string DecodeText3952()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 904, 4);
    }

    internal static string DecodeText396()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 209890, 52);
    }

    internal static string DecodeText3972()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 207802, 14);
    }

    /// <summary>
    /// Bytes 1398..1417 are followed directly by DecodeText0182 (1418..1425) and DecodeText0992
    /// (1426..1445). These three slices abut with no gap, so growing one overlaps the next.
    /// </summary>
    internal static string DecodeText3982()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 1398, 20);
    }

    internal static string DecodeText3992()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 25784, 10);
    }

    internal static string DecodeText4002()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 206450, 24);
    }

    internal static string DecodeText4012()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 8830, 36);
    }

    internal static string DecodeText4022()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 648, 2);
    }

    internal static string DecodeText4032()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 5958, 4);
    }

    internal static string DecodeText4042()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 32532, 10);
    }

    internal static string DecodeText4052()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 6466, 10);
    }

    internal static string DecodeText4062()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 38838, 12);
    }

    internal static string DecodeText4072()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 211510, 18);
    }

    internal static string DecodeText4082()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 211934, 26);
    }

    internal static string DecodeText4092()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 29474, 54);
    }

    internal static string DecodeText4102()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 218280, 36);
    }

    internal static string DecodeText4112()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 225842, 36);
    }

    internal static string DecodeText4122()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 220664, 40);
    }

    internal static string DecodeText4132()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 229194, 26);
    }

    internal static string DecodeText4142()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 228784, 32);
    }

    internal static string DecodeText4152()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 226656, 32);
    }

    internal static string DecodeText4162()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 224926, 40);
    }

    /// <summary>
    /// This entry reads 221924..221943. DecodeText0732 (221944..221959) and DecodeText1182
    /// (221960..221989) follow back to back.
    /// </summary>
    internal static string DecodeText4172()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 221924, 20);
    }

    internal static string DecodeText4182()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 221424, 26);
    }

    /// <summary>
    /// This entry reads 216428..216449, and DecodeText3712 begins at 216450.
    /// </summary>
    internal static string DecodeText4192()
    {
        return StringTable.TextEncoding.GetString(StringTable.Blob, 216428, 22);
    }
}
}
