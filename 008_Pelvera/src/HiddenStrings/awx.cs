/*
 * Serves fixed strings and unpacks compressed byte blocks. Each accessor passes h, its own start
 * and its own length to e.GetString. Decompress sizes a buffer from the block's header and calls
 * DecompressTo. DecompressTo reads that header to choose between a plain copy and DecompressCore.
 * DecompressCore reads 32-bit control words whose bits, lowest first, mark each step as literal
 * bytes or a copy token.
 */
namespace HiddenStrings
{
internal sealed partial class awx {
  /// <summary>
  /// Every accessor below has this form and differs only in its two constants, so editing one
  /// number affects only that accessor's call.
  /// </summary>
  internal static string µи() {
    return e.GetString(h, 110292, 38);
  }

  internal static string µй() {
    return e.GetString(h, 122886, 30);
  }

  internal static string µк() {
    return e.GetString(h, 249772, 16);
  }

  internal static string µл() {
    return e.GetString(h, 250372, 28);
  }

  internal static string µм() {
    return e.GetString(h, 278608, 20);
  }

  internal static string µн() {
    return e.GetString(h, 5728, 10);
  }

  internal static string µо() {
    return e.GetString(h, 115706, 18);
  }

  internal static string µп() {
    return e.GetString(h, 116152, 38);
  }

  internal static string µр() {
    return e.GetString(h, 116958, 42);
  }

  internal static string µс() {
    return e.GetString(h, 31482, 24);
  }

  internal static string µт() {
    return e.GetString(h, 117666, 18);
  }

  internal static string µу() {
    return e.GetString(h, 118238, 28);
  }

  internal static string µф() {
    return e.GetString(h, 118828, 32);
  }

  internal static string µч() {
    return e.GetString(h, 118252, 14);
  }

  internal static string µц() {
    return e.GetString(h, 119776, 18);
  }

  internal static string rbi() {
    return e.GetString(h, 291390, 38);
  }

  internal static string µш() {
    return e.GetString(h, 344, 48);
  }

  internal static string µщ() {
    return e.GetString(h, 123218, 22);
  }

  internal static string µъ() {
    return e.GetString(h, 255928, 38);
  }

  internal static string µы() {
    return e.GetString(h, 121224, 40);
  }

  internal static string µь() {
    return e.GetString(h, 120668, 40);
  }

  internal static string µэ() {
    return e.GetString(h, 121928, 18);
  }

  internal static string µю() {
    return e.GetString(h, 128218, 50);
  }

  internal static string µя() {
    return e.GetString(h, 132494, 36);
  }

  internal static string µё() {
    return e.GetString(h, 133336, 36);
  }

  internal static string µђ() {
    return e.GetString(h, 306134, 28);
  }

  internal static string µѓ() {
    return e.GetString(h, 134878, 36);
  }

  internal static string µє() {
    return e.GetString(h, 143476, 38);
  }

  internal static string µѕ() {
    return e.GetString(h, 144238, 38);
  }

  internal static string µі() {
    return e.GetString(h, 144612, 24);
  }

  internal static string µї() {
    return e.GetString(h, 147772, 40);
  }

  internal static string µј() {
    return e.GetString(h, 148454, 42);
  }

  internal static string µљ() {
    return e.GetString(h, 154356, 36);
  }

  internal static string µњ() {
    return e.GetString(h, 96582, 16);
  }

  internal static string µћ() {
    return e.GetString(h, 160854, 32);
  }

  internal static string µќ() {
    return e.GetString(h, 108730, 20);
  }

  internal static string µў() {
    return e.GetString(h, 162808, 34);
  }

  internal static string µџ() {
    return e.GetString(h, 164268, 36);
  }

  internal static string µҐ() {
    return e.GetString(h, 165142, 22);
  }

  internal static string µґ() {
    return e.GetString(h, 165756, 28);
  }

  internal static string µҒ() {
    return e.GetString(h, 41012, 6);
  }

  internal static string µғ() {
    return e.GetString(h, 14912, 16);
  }

  internal static string µҖ() {
    return e.GetString(h, 172818, 18);
  }

  internal static string µҗ() {
    return e.GetString(h, 174550, 28);
  }

  internal static string µҚ() {
    return e.GetString(h, 299710, 28);
  }

  internal static string µқ() {
    return e.GetString(h, 175718, 40);
  }

  internal static string µҜ() {
    return e.GetString(h, 176588, 28);
  }

  internal static string µҝ() {
    return e.GetString(h, 176882, 26);
  }

  internal static string µҢ() {
    return e.GetString(h, 273790, 36);
  }

  internal static string µң() {
    return e.GetString(h, 308796, 18);
  }

  internal static string µҮ() {
    return e.GetString(h, 278958, 28);
  }

  internal static string µү() {
    return e.GetString(h, 279676, 28);
  }

  internal static string µҰ() {
    return e.GetString(h, 71400, 26);
  }

  internal static string µұ() {
    return e.GetString(h, 224786, 28);
  }

  internal static string µҲ() {
    return e.GetString(h, 28, 30);
  }

  internal static string µҳ() {
    return e.GetString(h, 321146, 38);
  }

  internal static string µҸ() {
    return e.GetString(h, 282944, 28);
  }

  internal static string µҹ() {
    return e.GetString(h, 283594, 30);
  }

  internal static string µҺ() {
    return e.GetString(h, 284524, 22);
  }

  internal static string µһ() {
    return e.GetString(h, 287900, 24);
  }

  internal static string µӘ() {
    return e.GetString(h, 257680, 24);
  }

  internal static string µә() {
    return e.GetString(h, 288876, 28);
  }

  internal static string µӨ() {
    return e.GetString(h, 289366, 24);
  }

  internal static string µө() {
    return e.GetString(h, 58, 32);
  }

  internal static string qxq() {
    return e.GetString(h, 14710, 42);
  }

  internal static string qxr() {
    return e.GetString(h, 259296, 30);
  }

  internal static string qxs() {
    return e.GetString(h, 283706, 26);
  }

  internal static string qxt() {
    return e.GetString(h, 235116, 26);
  }

  internal static string qxu() {
    return e.GetString(h, 306620, 32);
  }

  internal static string qxv() {
    return e.GetString(h, 40782, 32);
  }

  internal static string qxw() {
    return e.GetString(h, 44, 2);
  }

  internal static string qxx() {
    return e.GetString(h, 180196, 18);
  }

  internal static string qxy() {
    return e.GetString(h, 266800, 22);
  }

  internal static string qxz() {
    return e.GetString(h, 181372, 30);
  }

  internal static string qya() {
    return e.GetString(h, 273332, 18);
  }

  internal static string qyb() {
    return e.GetString(h, 191326, 28);
  }

  internal static string qyc() {
    return e.GetString(h, 279228, 32);
  }

  internal static string qyd() {
    return e.GetString(h, 206470, 26);
  }

  internal static string qye() {
    return e.GetString(h, 206862, 30);
  }

  internal static string qyf() {
    return e.GetString(h, 207720, 42);
  }

  internal static string qyg() {
    return e.GetString(h, 282374, 34);
  }

  /// <summary>
  /// qyh uses qyf's start, 207720, with length 34 instead of 42. qyp likewise uses µр's start,
  /// 116958, with 32 instead of 42.
  /// </summary>
  internal static string qyh() {
    return e.GetString(h, 207720, 34);
  }

  internal static string qyi() {
    return e.GetString(h, 209526, 28);
  }

  internal static string qyj() {
    return e.GetString(h, 116342, 26);
  }

  internal static string qyk() {
    return e.GetString(h, 284726, 38);
  }

  internal static string qyl() {
    return e.GetString(h, 250046, 36);
  }

  internal static string qym() {
    return e.GetString(h, 251038, 34);
  }

  internal static string qyn() {
    return e.GetString(h, 212958, 18);
  }

  internal static string qyo() {
    return e.GetString(h, 333150, 32);
  }

  internal static string qyp() {
    return e.GetString(h, 116958, 32);
  }

  internal static string qyq() {
    return e.GetString(h, 227042, 80);
  }

  internal static string qyr() {
    return e.GetString(h, 225588, 122);
  }

  internal static string qys() {
    return e.GetString(h, 4978, 8);
  }

  internal static string qyt() {
    return e.GetString(h, 273044, 32);
  }

  internal static string qyu() {
    return e.GetString(h, 282058, 30);
  }

  internal static string qyv() {
    return e.GetString(h, 284274, 30);
  }

  internal static string qyw() {
    return e.GetString(h, 100300, 30);
  }

  internal static string qyx() {
    return e.GetString(h, 300118, 48);
  }

  internal static string qyy() {
    return e.GetString(h, 30846, 50);
  }

  internal static string qyz() {
    return e.GetString(h, 30024, 48);
  }

  internal static string qza() {
    return e.GetString(h, 68504, 48);
  }

  internal static string qzb() {
    return e.GetString(h, 17450, 70);
  }

  internal static string qzc() {
    return e.GetString(h, 109338, 72);
  }

  internal static string qzd() {
    return e.GetString(h, 303504, 72);
  }

  internal static string qze() {
    return e.GetString(h, 300096, 70);
  }

  internal static string qzf() {
    return e.GetString(h, 101658, 70);
  }

  internal static string qzg() {
    return e.GetString(h, 34406, 42);
  }

  internal static string qzh() {
    return e.GetString(h, 311774, 14);
  }

  internal static string qzi() {
    return e.GetString(h, 16872, 20);
  }

  internal static string qzj() {
    return e.GetString(h, 329232, 52);
  }

  internal static string qzk() {
    return e.GetString(h, 321556, 42);
  }

  internal static string qzl() {
    return e.GetString(h, 321912, 24);
  }

  internal static string qzm() {
    return e.GetString(h, 98676, 42);
  }

  internal static string qzn() {
    return e.GetString(h, 211802, 44);
  }

  /// <summary>
  /// The result is exactly the header's decompressed size, so a size of zero gives an empty array
  /// and nothing is written.
  /// </summary>
  internal static byte[] Decompress(byte[] source) {
    byte[] result = new byte[GetDecompressedSize(source, 0)];
    DecompressTo(source, 0, result, 0);
    return result;
  }

  /// <summary>
  /// Reads byteCount bytes little-endian, lowest byte first; for example 0x34, 0x12 with byteCount
  /// 2 gives 0x1234. A count outside 1 to 4 returns 0 without reading.
  /// </summary>
  internal static uint ReadUInt(byte[] buffer, int offset, int byteCount) {
    switch (byteCount) {
      case 4:
        return buffer[offset] + ((uint)buffer[offset + 1] << 8) + ((uint)buffer[offset + 2] << 16) + ((uint)buffer[offset + 3] << 24);
      case 3:
        return buffer[offset] + ((uint)buffer[offset + 1] << 8) + ((uint)buffer[offset + 2] << 16);
      case 2:
        return buffer[offset] + ((uint)buffer[offset + 1] << 8);
      case 1:
        return buffer[offset];
    }
    return 0u;
  }

  /// <summary>
  /// Copying forward one byte at a time is what back-references rely on. When the source starts
  /// fewer than count bytes behind the target, bytes just written are read again. For example,
  /// offset 1 with count 5 repeats the last byte five times.
  /// </summary>
  internal static void CopyBytes(byte[] source, int sourceOffset, byte[] target, int targetOffset, int count) {
    for (int index = 0; index < count; index++) {
      target[targetOffset + index] = source[sourceOffset + index];
    }
  }

  /// <summary>
  /// If the first four bytes read as 961696590, the header is long and the size sits at +12.
  /// Otherwise byte 0 is a flag byte, and the two size fields follow it.
  /// </summary>
  internal static int GetDecompressedSize(byte[] source, int offset) {
    if (ReadUInt(source, offset, 4) != 961696590u) {
      // Bit 1 of the flag byte selects four-byte size fields instead of one-byte ones; the
      // decompressed size follows the compressed size field.
      int headerSize =(source[offset] & 2) == 2 ? 4 : 1;
      uint value = ReadUInt(source, offset + headerSize + 1, headerSize);
      // The mask keeps only headerSize bytes: for 1 the shift is 24, leaving 0xFF; for 4 the shift
      // is 0, keeping every bit.
      return (int)value & (int)(uint.MaxValue >> (4 - headerSize) * 8);
    }

    return (int)ReadUInt(source, offset + 12, 4);
  }

  internal static int GetCompressedSize(byte[] source, int offset) {
    if (ReadUInt(source, offset, 4) != 961696590u) {
      int headerSize =(source[offset] & 2) == 2 ? 4 : 1;
      // Same layout as GetDecompressedSize, but this reads the first size field, at +1.
      uint value = ReadUInt(source, offset + 1, headerSize);
      return (int)value & (int)(uint.MaxValue >> (4 - headerSize) * 8);
    }

    return (int)ReadUInt(source, offset + 8, 4);
  }

  /// <summary>
  /// Every token is read as four bytes starting at src, so the source must stay readable a few
  /// bytes past the last token. compressedSize is only tested for zero.
  /// </summary>
  internal static void DecompressCore(byte[] source, int sourceOffset, int compressedSize, byte[] target, int targetOffset, int decompressedSize) {
    int src = sourceOffset;
    int dst = targetOffset;
    int end = targetOffset + decompressedSize;
    // The literal step writes four bytes at once, so it may run only while dst is below this
    // point.
    int lastSafe = end - 3;
    // Control equal to 1 means no flags are left. Each control word carries 31 flags under a top
    // marker bit, and after 31 shifts only that marker bit remains.
    uint control = 1u;
    if (compressedSize == 0 || decompressedSize == 0) {
      return;
    }

    // An output of three bytes or fewer holds no tokens: the control word is skipped and the bytes
    // are copied. For example, decompressedSize 3 at targetOffset 0 gives lastSafe 0, so this path
    // runs.
    if (dst >= lastSafe) {
      src += 4;
      while (dst < end) {
        target[dst++] = source[src++];
      }

      return;
    }

    while (true) {
      if (control == 1u) {
        control = ReadUInt(source, src, 4);
        src += 4;
      }

      // Four bytes are read at once; each token kind uses only its own bytes and advances src by
      // its own size.
      uint fetch = ReadUInt(source, src, 4);
      if ((control & 1u) == 1u) {
        control >>= 1;
        uint offset;
        // Low bits 00 form a one-byte token: the offset is the top six bits and the length is 3.
        // For example, byte 0x14 copies the three bytes starting 5 back.
        if ((fetch & 3u) == 0u) {
          offset = (fetch & 255u) >> 2;
          CopyBytes(target, dst - (int)offset, target, dst, 3);
          dst += 3;
          src++;
          continue;
        }

        // Low bits 01 form a two-byte token with a 14-bit offset, up to 16383, and length 3.
        if ((fetch & 2u) == 0u) {
          offset = (fetch & 65535u) >> 2;
          CopyBytes(target, dst - (int)offset, target, dst, 3);
          dst += 3;
          src += 2;
          continue;
        }

        uint length;
        // Low bits 10 form a two-byte token: bits 2 to 5 hold length minus 3, giving 3 to 18, and
        // bits 6 to 15 hold the offset, up to 1023.
        if ((fetch & 1u) == 0u) {
          offset = (fetch & 65535u) >> 6;
          length = ((fetch >> 2 & 15u) + 3u);
          CopyBytes(target, dst - (int)offset, target, dst, (int)length);
          dst += (int)length;
          src += 2;
          continue;
        }

        // Low bits 011 form a three-byte token: bits 3 to 7 hold length minus 3, giving 3 to 34,
        // and bits 8 to 23 hold the offset.
        if ((fetch & 4u) == 0u) {
          offset = (fetch & 16777215u) >> 8;
          length = ((fetch >> 3 & 31u) + 3u);
          CopyBytes(target, dst - (int)offset, target, dst, (int)length);
          dst += (int)length;
          src += 3;
          continue;
        }

        // Low bits 0111 form a four-byte token: bits 4 to 14 hold length minus 3, and bits 15 and
        // up hold the offset. A zero offset marks a twelve-byte form whose length and offset
        // follow as four-byte values.
        if ((fetch & 8u) == 0u) {
          offset = (fetch >> 15);
          if (offset != 0) {
            length = ((fetch >> 4 & 2047u) + 3u);
            src += 4;
          } else {
            length = ReadUInt(source, src + 4, 4);
            offset = ReadUInt(source, src + 8, 4);
            src += 12;
          }

          CopyBytes(target, dst - (int)offset, target, dst, (int)length);
          dst += (int)length;
          continue;
        }

        // Low bits 1111 form a run: the byte in bits 16 to 23 is written length times, with length
        // in bits 4 to 15. A zero length marks a seven-byte form whose length follows at src + 3.
        byte value = (byte)(fetch >> 16);
        length = (fetch >> 4 & 4095u);
        if (length != 0) {
          src += 3;
        } else {
          length = ReadUInt(source, src + 3, 4);
          src += 7;
        }

        for (int index = 0; index < length; index++) {
          target[dst++] = value;
        }
      } else {
        // A zero flag means literals. Four bytes are copied at once, but dst moves only past the
        // counted ones, and later steps overwrite the rest.
        CopyBytes(source, src, target, dst, 4);
        // The count is the number of zero flags at the bottom of control, at most 4: low nibble
        // 0010 gives 1, 0100 gives 2, 1000 gives 3 and 0000 gives 4.
        int bits = (int)control & 15;
        int literalCount = 0;
        if (bits % 2 == 0) {
          bits /= 2;
          if (bits % 2 > 0) {
            literalCount = 1;
          } else {
            bits /= 2;
            literalCount = (bits % 2 > 0) ? 2 : (bits == 0)? 4 : 3;
          }
        }

        dst += literalCount;
        src += literalCount;
        control >>= literalCount;
        // Only this step checks the boundary; once it is reached, the tail loop writes the
        // remaining bytes.
        if (dst >= lastSafe) {
          break;
        }
      }
    }

    // Each remaining byte is taken as a literal and uses up one flag; the flag itself is never
    // tested.
    while (dst < end) {
      if (control == 1u) {
        // At a word boundary the control word is skipped, not read. 0x80000000 returns to 1 after
        // 31 shifts, matching the 31 flags of a real word.
        src += 4;
        control = 2147483648u;
      }

      if (1 > (targetOffset + decompressedSize - dst))
        return;
      target[dst++] = source[src++];
      control >>= 1;
    }
  }

  /// <summary>
  /// Returns the count of bytes written, or 0 for an empty or unrecognized block. target needs room
  /// for the decompressed size starting at targetOffset.
  /// </summary>
  internal static int DecompressTo(byte[] source, int offset, byte[] target, int targetOffset) {
    int compressedSize = GetCompressedSize(source, offset);
    int decompressedSize = GetDecompressedSize(source, offset);
    if (decompressedSize == 0) {
      return 0;
    }

    // In a long header, a mode of 1 at +16 means compressed data at +32; any other mode means the
    // data there is copied as is.
    if (ReadUInt(source, offset, 4) == 961696590u) {
      if (ReadUInt(source, offset + 16, 4) != 1u) {
        CopyBytes(source, offset + 32, target, targetOffset, decompressedSize);
      } else {
        DecompressCore(source, offset + 32, compressedSize, target, targetOffset, decompressedSize);
      }

      return decompressedSize;
    }

    // In a short header only bits 0 and 1 may be set: bit 0 means compressed, bit 1 means
    // four-byte sizes. The header is 3 or 9 bytes long; for example, flag 0x03 puts compressed
    // data at +9.
    if ((source[offset] & 252) == 0) {
      int headerSize = ((source[offset] & 2) == 2)? 4 : 1;
      int headerLength = 2 * headerSize + 1;
      if ((source[offset] & 1) == 1) {
        DecompressCore(source, offset + headerLength, compressedSize, target, targetOffset, decompressedSize);
      } else {
        CopyBytes(source, offset + headerLength, target, targetOffset, decompressedSize);
      }

      return decompressedSize;
    }

    // Any other first byte is not a known header, so nothing is written.
    return 0;
  }
}
}
