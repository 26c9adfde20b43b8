/*
 * Decompresses a byte buffer whose header gives the compressed and decompressed sizes. Decompress
 * reads the output size, allocates exactly that many bytes and hands off to DecompressTo.
 * DecompressTo accepts either a 32-byte header, marked by a fixed four-byte value, or a short
 * header of one flag byte and two size fields. A flag in either header chooses between a plain
 * CopyBytes of stored bytes and DecompressCore, an LZ-style decoder driven by 32-bit control
 * words. All integers are read little-endian through ReadUInt.
 */
namespace XamlGeneratedNamespace
{
	internal sealed partial class al
	{
		internal static byte[] Decompress(byte[] source)
		{
			byte[] destination = new byte[GetDecompressedSize(source, 0)];
			DecompressTo(source, 0, destination, 0);
			return destination;
		}

		internal static uint ReadUInt(byte[] buffer, int offset, int byteCount)
		{
			switch (byteCount)
			{
			case 4:
				// Little-endian: the bytes 01 02 00 00 with count 4 give 0x201, which is 513.
				return (uint)buffer[offset] + ((uint)buffer[offset + 1] << 8) + ((uint)buffer[offset + 2] << 16) + ((uint)buffer[offset + 3] << 24);
			case 3:
				return (uint)buffer[offset] + ((uint)buffer[offset + 1] << 8) + ((uint)buffer[offset + 2] << 16);
			case 2:
				return (uint)buffer[offset] + ((uint)buffer[offset + 1] << 8);
			case 1:
				return buffer[offset];
			// A count outside 1 to 4 returns zero rather than throwing.
			default:
				return 0u;
			}
		}

		internal static void CopyBytes(byte[] source, int sourceOffset, byte[] destination, int destinationOffset, int count)
		{
			// The copy runs forward byte by byte, so an overlapping copy within one array re-reads
			// bytes it has just written; a match with offset 1 and length 5 therefore repeats the
			// previous byte five times.
			for (int i = 0; i < count; i++)
			{
				destination[destinationOffset + i] = source[sourceOffset + i];
			}
		}

		internal static int GetDecompressedSize(byte[] source, int offset)
		{
			if (ReadUInt(source, offset, 4) != 961696590)
			{
				// Bit 1 of the flag byte selects one-byte or four-byte size fields; the
				// decompressed size is the second field.
				int fieldSize = ((source[offset] & 2) != 2) ? 1 : 4;
				return (int)ReadUInt(source, offset + fieldSize + 1, fieldSize) & (int)(uint.MaxValue >> (4 - fieldSize) * 8);
			}
			// In the long header the compressed size is at byte 8 and the decompressed size at
			// byte 12.
			return (int)ReadUInt(source, offset + 12, 4);
		}

		internal static int GetCompressedSize(byte[] source, int offset)
		{
			if (ReadUInt(source, offset, 4) != 961696590)
			{
				int fieldSize = ((source[offset] & 2) != 2) ? 1 : 4;
				return (int)ReadUInt(source, offset + 1, fieldSize) & (int)(uint.MaxValue >> (4 - fieldSize) * 8);
			}
			return (int)ReadUInt(source, offset + 8, 4);
		}

		internal static void DecompressCore(byte[] source, int sourceOffset, int compressedSize, byte[] destination, int destinationOffset, int size)
		{
			int src = sourceOffset;
			int dst = destinationOffset;
			int end = destinationOffset + size;
			// The main loop stops once dst reaches this point, and the tail loop then copies the
			// last bytes as literals.
			int lastMatchStart = end - 3;
			uint control = 1u;
			if (compressedSize == 0 || size == 0)
			{
				return;
			}
			// Outputs shorter than four bytes are stored raw after a skipped four-byte control
			// word.
			if (dst >= lastMatchStart)
			{
				src += 4;
				while (dst < end)
				{
					destination[dst++] = source[src++];
				}
				return;
			}
			while (true)
			{
				// When only the sentinel bit is left, the next four bytes form a new control word;
				// each low bit marks the next item as a match (1) or a literal (0).
				if (control == 1)
				{
					control = ReadUInt(source, src, 4);
					src += 4;
				}
				// Four bytes are peeked, but src advances only by the length of the code it
				// consumes.
				uint fetch = ReadUInt(source, src, 4);
				if ((control & 1) == 1)
				{
					control >>= 1;
					uint matchOffset;
					uint matchLength;
					// Low bits 00 mean a one-byte code with a 6-bit offset and length 3; the byte
					// 0x14 gives offset 5.
					if ((fetch & 3) == 0)
					{
						matchOffset = (fetch & 0xFFu) >> 2;
						CopyBytes(destination, dst - (int)matchOffset, destination, dst, 3);
						dst += 3;
						src++;
						continue;
					}
					// Low bits 01 mean a two-byte code with a 14-bit offset and length 3.
					if ((fetch & 2) == 0)
					{
						matchOffset = (fetch & 0xFFFFu) >> 2;
						CopyBytes(destination, dst - (int)matchOffset, destination, dst, 3);
						dst += 3;
						src += 2;
						continue;
					}
					// Low bits 10 mean a two-byte code with a 10-bit offset and a 4-bit length
					// plus 3.
					if ((fetch & 1) == 0)
					{
						matchOffset = (fetch & 0xFFFFu) >> 6;
						matchLength = ((fetch >> 2) & 0xFu) + 3;
						CopyBytes(destination, dst - (int)matchOffset, destination, dst, (int)matchLength);
						dst += (int)matchLength;
						src += 2;
						continue;
					}
					// Low bits 011 mean a three-byte code with a 16-bit offset and a 5-bit length
					// plus 3.
					if ((fetch & 4) == 0)
					{
						matchOffset = (fetch & 0xFFFFFFu) >> 8;
						matchLength = ((fetch >> 3) & 0x1Fu) + 3;
						CopyBytes(destination, dst - (int)matchOffset, destination, dst, (int)matchLength);
						dst += (int)matchLength;
						src += 3;
						continue;
					}
					if ((fetch & 8) == 0)
					{
						matchOffset = fetch >> 15;
						// A zero offset means an explicit 32-bit length and offset follow the
						// code.
						if (matchOffset != 0)
						{
							matchLength = ((fetch >> 4) & 0x7FFu) + 3;
							src += 4;
						}
						else
						{
							matchLength = ReadUInt(source, src + 4, 4);
							matchOffset = ReadUInt(source, src + 8, 4);
							src += 12;
						}
						CopyBytes(destination, dst - (int)matchOffset, destination, dst, (int)matchLength);
						dst += (int)matchLength;
						continue;
					}
					// The low nibble 1111 means a run of the third code byte; a zero count field
					// means a 32-bit count follows.
					byte value = (byte)(fetch >> 16);
					uint runLength = (fetch >> 4) & 0xFFFu;
					if (runLength != 0)
					{
						src += 3;
					}
					else
					{
						runLength = ReadUInt(source, src + 3, 4);
						src += 7;
					}
					for (int i = 0; i < runLength; i++)
					{
						destination[dst++] = value;
					}
					continue;
				}
				CopyBytes(source, src, destination, dst, 4);
				// Bit 0 is clear here, so literalCount counts consecutive clear bits up to four: a
				// low nibble of 1000 gives 3 and 0000 gives 4. Only that many of the four copied
				// bytes are kept.
				int flags = (int)control & 0xF;
				int literalCount = 0;
				if (flags % 2 == 0)
				{
					flags /= 2;
					if (flags % 2 > 0)
					{
						literalCount = 1;
					}
					else
					{
						flags /= 2;
						literalCount = (flags % 2 > 0) ? 2 : ((flags == 0) ? 4 : 3);
					}
				}
				dst += literalCount;
				src += literalCount;
				control >>= literalCount;
				if (dst >= lastMatchStart)
				{
					break;
				}
			}
			while (dst < end)
			{
				// The tail skips control words; the value 2^31 reaches 1 after 31 shifts, which
				// triggers the next skip.
				if (control == 1)
				{
					src += 4;
					control = 2147483648u;
				}
				if (1 > destinationOffset + size - dst)
				{
					break;
				}
				destination[dst++] = source[src++];
				control >>= 1;
			}
		}

		internal static int DecompressTo(byte[] source, int sourceOffset, byte[] destination, int destinationOffset)
		{
			int compressedSize = GetCompressedSize(source, sourceOffset);
			int size = GetDecompressedSize(source, sourceOffset);
			// A zero decompressed size returns 0 without writing to the destination.
			if (size == 0)
			{
				return 0;
			}
			if (ReadUInt(source, sourceOffset, 4) == 961696590)
			{
				// In the long header, 1 at byte 16 means compressed data and any other value means
				// stored bytes; both start at byte 32.
				if (ReadUInt(source, sourceOffset + 16, 4) != 1)
				{
					CopyBytes(source, sourceOffset + 32, destination, destinationOffset, size);
				}
				else
				{
					DecompressCore(source, sourceOffset + 32, compressedSize, destination, destinationOffset, size);
				}
				return size;
			}
			// The short form requires the upper six flag bits to be clear; any other value returns
			// 0.
			if ((source[sourceOffset] & 0xFC) == 0)
			{
				int fieldSize = (((source[sourceOffset] & 2) == 2) ? 4 : 1);
				// The header is 3 bytes with one-byte fields and 9 bytes with four-byte fields.
				int headerSize = 2 * fieldSize + 1;
				if ((source[sourceOffset] & 1) == 1)
				{
					DecompressCore(source, sourceOffset + headerSize, compressedSize, destination, destinationOffset, size);
				}
				else
				{
					CopyBytes(source, sourceOffset + headerSize, destination, destinationOffset, size);
				}
				return size;
			}
			return 0;
		}
	}
}
