/*
 * Decompresses a byte buffer that carries its own size header, using an LZ-style stream of
 * literals and back-references. DecompressBuffer reads the output size with ReadDecompressedSize,
 * allocates an exact array and hands it to DecompressInto. DecompressInto accepts either a short
 * header (one flag byte plus two size fields) or a long header that begins with a fixed four-byte
 * marker. Depending on a flag, the payload is either copied as stored bytes or decoded by
 * DecodeTokens, which is steered by a 32-bit control word. All multi-byte numbers are read
 * little-endian through ReadLittleEndian.
 */
namespace XamlGeneratedNamespace
{
    internal sealed partial class v
    {
        /// <summary>
        /// If the first byte has any of its upper six bits set and no marker is present,
        /// DecompressInto returns 0 and the returned array stays zero-filled.
        /// </summary>
        internal static byte[] DecompressBuffer(byte[] source)
        {
            byte[] buffer = new byte[ReadDecompressedSize(source, 0)];
            DecompressInto(source, 0, buffer, 0);
            return buffer;
        }
        /// <summary>
        /// Assembles count bytes, lowest first, into an unsigned value; bytes 0x34, 0x12 with count
        /// 2 give 0x1234. Counts outside 1 to 4 yield 0, and offset+count must stay inside the
        /// buffer.
        /// </summary>
        internal static uint ReadLittleEndian(byte[] buffer, int offset, int count)
        {
            switch (count)
            {
                case 4:
                    return buffer[offset] + ((uint)buffer[offset + 1] << 8) + ((uint)buffer[offset + 2] << 16) + ((uint)buffer[offset + 3] << 24);
                case 3:
                    return buffer[offset] + ((uint)buffer[offset + 1] << 8) + ((uint)buffer[offset + 2] << 16);
                case 2:
                    return buffer[offset] + ((uint)buffer[offset + 1] << 8);
                case 1:
                    return buffer[offset];
                default:
                    return 0;
            }
        }
        /// <summary>
        /// Copies one byte at a time from the lowest index upward, so when source and destination
        /// overlap, bytes just written are copied again; a back-reference with distance 1 and
        /// length 5 repeats the last byte five times.
        /// </summary>
        internal static void CopyBytes(byte[] source, int sourceIndex, byte[] destination, int destinationIndex, int count)
        {
            for (int i = 0; i < count; i++)
            {
                destination[destinationIndex + i] = source[sourceIndex + i];
            }
        }
        /// <summary>
        /// In the short header byte 0 holds flags, and bit 1 chooses one-byte or four-byte size
        /// fields; in the long header the size is the four bytes at offset 12.
        /// </summary>
        internal static int ReadDecompressedSize(byte[] buffer, int offset)
        {
            if (ReadLittleEndian(buffer, offset, 4) != 0x3952534E)
            {
                int fieldSize = (buffer[offset] & 0x02) == 2 ? 4 : 1;
                // The decompressed size follows the compressed size field, so it sits at offset 2
                // with one-byte fields and at offset 5 with four-byte fields.
                uint value = ReadLittleEndian(buffer, offset + fieldSize + 1, fieldSize);
                return (int)(value) & (int)(uint.MaxValue >> ((4 - fieldSize) * 8));
            }
            else
            {
                return (int)(ReadLittleEndian(buffer, offset + 12, 4));
            }
        }
        /// <summary>
        /// Same header rules as ReadDecompressedSize, but the compressed size comes first: at
        /// offset 1 in the short header, or at offset 8 after the marker.
        /// </summary>
        internal static int ReadCompressedSize(byte[] buffer, int offset)
        {
            if (ReadLittleEndian(buffer, offset, 4) != 0x3952534E)
            {
                int fieldSize = (buffer[offset] & 0x02) == 2 ? 4 : 1;
                uint value = ReadLittleEndian(buffer, offset + 1, fieldSize);
                return (int)(value) & (int)(uint.MaxValue >> ((4 - fieldSize) * 8));
            }
            else
            {
                return (int)(ReadLittleEndian(buffer, offset + 8, 4));
            }
        }
        /// <summary>
        /// One control-word bit is consumed per step from the low end: 0 marks literal bytes, 1
        /// marks a back-reference or fill run. When the word has shifted down to exactly 1 its
        /// flags are spent and the next four source bytes become the new control word, so a set
        /// high bit acts as the sentinel.
        /// </summary>
        internal static void DecodeTokens(byte[] source, int sourceIndex, int compressedSize, byte[] destination, int destinationIndex, int decompressedSize)
        {
            int sourcePos = sourceIndex;
            int destPos = destinationIndex;
            int destEnd = destinationIndex + decompressedSize;
            // The literal path writes four bytes at a time, so the main loop must stop once fewer
            // than four output bytes remain; copyLimit marks that point.
            int copyLimit = destEnd - 3;
            // Starting at 1 forces a control word to be read on the first pass.
            uint controlWord = 1;
            if (compressedSize == 0 || decompressedSize == 0)
            {
                return;
            }
            // Outputs shorter than four bytes skip the main loop: the four-byte control word is
            // stepped over and the bytes are copied as literals.
            if (destPos >= copyLimit)
            {
                sourcePos += 4;
                while (destPos < destEnd)
                {
                    destination[destPos++] = source[sourcePos++];
                }
                return;
            }
            while (true)
            {
                if (controlWord == 1)
                {
                    controlWord = ReadLittleEndian(source, sourcePos, 4);
                    sourcePos += 4;
                }
                // Four bytes are peeked, but each token form advances sourcePos only by its own
                // length, from one to twelve bytes.
                uint token = ReadLittleEndian(source, sourcePos, 4);
                if ((controlWord & 1) == 1)
                {
                    controlWord >>= 1;
                    uint distance;
                    // Low bits 00 mean a one-byte token with distance in bits 2 to 7 and length 3;
                    // byte 0x0C gives distance 3, replaying the three bytes just written.
                    if ((token & 3) == 0)
                    {
                        distance = (token & 0xFF) >> 2;
                        CopyBytes(destination, destPos - (int)(distance), destination, destPos, 3);
                        destPos += 3;
                        sourcePos++;
                    }
                    else if ((token & 2) == 0)
                    {
                        // Low bits 01 mean a two-byte token with distance in bits 2 to 15 and
                        // length 3.
                        distance = (token & 0xFFFF) >> 2;
                        CopyBytes(destination, destPos - (int)(distance), destination, destPos, 3);
                        destPos += 3;
                        sourcePos += 2;
                    }
                    else
                    {
                        if ((token & 1) == 0)
                        {
                            // Low bits 10 mean a two-byte token with length in bits 2 to 5 plus 3
                            // (3 to 18) and distance in bits 6 to 15.
                            distance = (token & 0xFFFF) >> 6;
                            uint length = ((token >> 2) & 0xF) + 3;
                            CopyBytes(destination, destPos - (int)(distance), destination, destPos, (int)(length));
                            destPos += (int)(length);
                            sourcePos += 2;
                        }
                        else if ((token & 4) == 0)
                        {
                            // Low three bits 011 mean a three-byte token with length in bits 3 to
                            // 7 plus 3 (3 to 34) and distance in bits 8 to 23.
                            distance = (token & 0xFFFFFF) >> 8;
                            uint length = ((token >> 3) & 0x1F) + 3;
                            CopyBytes(destination, destPos - (int)(distance), destination, destPos, (int)(length));
                            destPos += (int)(length);
                            sourcePos += 3;
                        }
                        else if ((token & 8) == 0)
                        {
                            // Low four bits 0111 mean a four-byte token with distance in bits 15
                            // to 31 and length in bits 4 to 14 plus 3; a zero distance switches to
                            // a twelve-byte form whose explicit four-byte length and distance
                            // follow the token.
                            distance = token >> 15;
                            uint length;
                            if (distance != 0)
                            {
                                length = ((token >> 4) & 0x7FF) + 3;
                                sourcePos += 4;
                            }
                            else
                            {
                                length = ReadLittleEndian(source, sourcePos + 4, 4);
                                distance = ReadLittleEndian(source, sourcePos + 8, 4);
                                sourcePos += 12;
                            }
                            CopyBytes(destination, destPos - (int)(distance), destination, destPos, (int)(length));
                            destPos += (int)(length);
                        }
                        else
                        {
                            // Low four bits 1111 mean a fill run repeating the byte in bits 16 to
                            // 23; a nonzero length in bits 4 to 15 makes a three-byte token, while
                            // zero means a four-byte length follows, seven bytes in all.
                            byte fillByte = (byte)(token >> 16);
                            uint length = (token >> 4) & 0xFFF;
                            if (length != 0)
                            {
                                sourcePos += 3;
                            }
                            else
                            {
                                length = ReadLittleEndian(source, sourcePos + 3, 4);
                                sourcePos += 7;
                            }
                            for (int i = 0; i < length; i++)
                            {
                                destination[destPos++] = fillByte;
                            }
                        }
                    }
                }
                else
                {
                    // Four bytes are copied up front, but only as many count as there are
                    // consecutive zero flag bits at the bottom of the control word, capped at
                    // four; any extra bytes are overwritten by later output.
                    CopyBytes(source, sourcePos, destination, destPos, 4);
                    int bits = (int)(controlWord & 0xF);
                    int literalCount = 0;
                    if (bits % 2 == 0)
                    {
                        bits /= 2;
                        if (bits % 2 > 0)
                        {
                            literalCount = 1;
                        }
                        else
                        {
                            bits /= 2;
                            // Worked cases for the low four bits: xx10 gives 1, x100 gives 2, 1000
                            // gives 3 and 0000 gives 4.
                            literalCount = (bits % 2 > 0) ? 2 : (bits == 0) ? 4 : 3;
                        }
                    }
                    destPos += literalCount;
                    sourcePos += literalCount;
                    // Shifting by literalCount consumes one flag bit per literal byte, keeping the
                    // control word aligned with the output.
                    controlWord >>= literalCount;
                    // Only literal steps test copyLimit, so the switch to the byte-by-byte tail
                    // happens right after a literal run.
                    if (destPos >= copyLimit)
                    {
                        break;
                    }
                }
            }
            // The remaining bytes are plain literals copied one at a time; when the control word
            // is spent, its four source bytes are skipped and 0x80000000 is loaded, so 31 more
            // shifts pass before the next skip.
            while (destPos < destEnd)
            {
                if (controlWord == 1)
                {
                    sourcePos += 4;
                    controlWord = 0x80000000;
                }
                if (1 > destinationIndex + decompressedSize - destPos)
                {
                    return;
                }
                destination[destPos++] = source[sourcePos++];
                controlWord >>= 1;
            }
        }
        /// <summary>
        /// Returns the number of bytes written, or 0 when the decompressed size is 0 or the header
        /// is not recognized; destination must already have room for decompressedSize bytes from
        /// destinationIndex.
        /// </summary>
        internal static int DecompressInto(byte[] source, int sourceIndex, byte[] destination, int destinationIndex)
        {
            int compressedSize = ReadCompressedSize(source, sourceIndex);
            int decompressedSize = ReadDecompressedSize(source, sourceIndex);
            if (decompressedSize == 0)
            {
                return 0;
            }
            // In the long header the payload starts at offset 32; a value of 1 at offset 16 means
            // it is token-encoded, and any other value means it is stored and copied as is.
            if (ReadLittleEndian(source, sourceIndex, 4) == 0x3952534E)
            {
                if (ReadLittleEndian(source, sourceIndex + 16, 4) != 1)
                {
                    CopyBytes(source, sourceIndex + 32, destination, destinationIndex, decompressedSize);
                    return decompressedSize;
                }
                DecodeTokens(source, sourceIndex + 32, compressedSize, destination, destinationIndex, decompressedSize);
                return decompressedSize;
            }
            // The short header is accepted only when the upper six bits of byte 0 are clear; bit 0
            // then says whether the payload is token-encoded and bit 1 sets the field width.
            if ((source[sourceIndex] & 0xFC) == 0)
            {
                int fieldSize = (source[sourceIndex] & 2) == 2 ? 4 : 1;
                // One flag byte plus two size fields gives 3 bytes with one-byte fields and 9 with
                // four-byte fields.
                int headerSize = 2 * fieldSize + 1;
                if ((source[sourceIndex] & 1) == 1)
                {
                    DecodeTokens(source, sourceIndex + headerSize, compressedSize, destination, destinationIndex, decompressedSize);
                    return decompressedSize;
                }
                CopyBytes(source, sourceIndex + headerSize, destination, destinationIndex, decompressedSize);
                return decompressedSize;
            }
            return 0;
        }
    }
}
