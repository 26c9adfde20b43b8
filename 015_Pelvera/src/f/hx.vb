Namespace f
    Partial Friend NotInheritable Class hx

        ''' <summary>
        ''' Sizes the output from the header's decompressed-size field and fills it through
        ''' Decompress. When the first byte has flags beyond its low two bits and there is no
        ''' signature, Decompress writes nothing, so the array keeps its zero bytes. A size of 0
        ''' gives an empty array.
        ''' </summary>
        Friend Shared Function DecompressBuffer(ByVal source As Byte()) As Byte()
            Dim result As Byte() = New Byte(GetDecompressedSize(source, 0) - 1) {}
            Decompress(source, 0, result, 0)
            Return result
        End Function

        ''' <summary>
        ''' Joins byteCount bytes little-endian, lowest address first; for example, bytes 34 12 with
        ''' count 2 give &amp;H1234. Counts outside 1 to 4 return 0 without reading.
        ''' </summary>
        Friend Shared Function ReadUInt(ByVal source As Byte(), ByVal offset As Integer, ByVal byteCount As Integer) As UInteger
            Select Case byteCount
                Case 4
                    Return source(offset) + (CUInt(source(offset + 1)) << 8) + (CUInt(source(offset + 2)) << 16) + (CUInt(source(offset + 3)) << 24)
                Case 3
                    Return source(offset) + (CUInt(source(offset + 1)) << 8) + (CUInt(source(offset + 2)) << 16)
                Case 2
                    Return source(offset) + (CUInt(source(offset + 1)) << 8)
                Case 1
                    Return source(offset)
                Case Else
                    Return 0UI
            End Select
        End Function

        ''' <summary>
        ''' Copies forward one byte at a time. When the source lies fewer than count bytes behind
        ''' the destination in the same array, bytes just written are read again and the pattern
        ''' repeats; for example, copying 4 bytes from 2 back after "ab" gives "abab".
        ''' </summary>
        Friend Shared Sub CopyBytes(ByVal source As Byte(), ByVal sourceOffset As Integer, ByVal destination As Byte(), ByVal destOffset As Integer, ByVal count As Integer)
            For index As Integer = 0 To count - 1
                destination(destOffset + index) = source(sourceOffset + index)
            Next
        End Sub

        ''' <summary>
        ''' Handles two header layouts. Unless the first four bytes read as 961696590, bit 1 of the
        ''' first byte sets a field width of 4 or 1, and the layout is a flag byte, then the
        ''' compressed size, then the decompressed size. For example, a first byte of 3 means width
        ''' 4, so the size is read at offset+5. The mask keeps only width bytes (&amp;HFF for width
        ''' 1). With the signature, the size is at offset+12.
        ''' </summary>
        Friend Shared Function GetDecompressedSize(ByVal source As Byte(), ByVal offset As Integer) As Integer
            If ReadUInt(source, offset, 4) <> 961696590UI Then
                Dim width As Integer = If((source(offset) And 2) = 2, 4, 1)
                Dim value As UInteger = ReadUInt(source, offset + width + 1, width)
                Return CInt(value And (UInteger.MaxValue >> ((4 - width) * 8)))
            Else
                Return CInt(ReadUInt(source, offset + 12, 4))
            End If
        End Function

        ''' <summary>
        ''' Reads the compressed-size field of the same two layouts: right after the flag byte, or
        ''' at offset+8 after the signature.
        ''' </summary>
        Friend Shared Function GetCompressedSize(ByVal source As Byte(), ByVal offset As Integer) As Integer
            If ReadUInt(source, offset, 4) <> 961696590UI Then
                Dim width As Integer = If((source(offset) And 2) = 2, 4, 1)
                Dim value As UInteger = ReadUInt(source, offset + 1, width)
                Return CInt(value And (UInteger.MaxValue >> ((4 - width) * 8)))
            Else
                Return CInt(ReadUInt(source, offset + 8, 4))
            End If
        End Function

        ''' <summary>
        ''' Decodes 32-bit little-endian control words, each followed by the items it governs;
        ''' control bits, lowest first, mark each item as a literal (0) or a copy token (1). length
        ''' must be the exact output size, and compressedSize is only checked for zero.
        ''' </summary>
        Friend Shared Sub DecompressCore(ByVal source As Byte(), ByVal offset As Integer, ByVal compressedSize As Integer, ByVal destination As Byte(), ByVal destOffset As Integer, ByVal length As Integer)
            Dim inPos As Integer = offset
            Dim outPos As Integer = destOffset
            Dim outEnd As Integer = destOffset + length
            ' The main loop runs only while at least four output bytes remain, because the literal
            ' branch always writes four bytes before it counts how many are real.
            Dim safeEnd As Integer = outEnd - 3
            ' Starting at 1 forces a control-word load on the first pass; later, control drops to
            ' exactly 1 when only its highest set bit remains, which triggers the next load.
            Dim control As UInteger = 1UI

            If compressedSize = 0 OrElse length = 0 Then
                Exit Sub
            End If
            ' Outputs of three bytes or fewer skip the leading control word and are taken as plain
            ' bytes.
            If outPos >= safeEnd Then
                inPos += 4
                While outPos < outEnd
                    destination(outPos) = source(inPos)
                    outPos += 1
                    inPos += 1
                End While
                Exit Sub
            End If
            Do
                If control = 1UI Then
                    control = ReadUInt(source, inPos, 4)
                    inPos += 4
                End If
                ' Peeks four bytes without advancing; each branch then advances inPos by the real
                ' token size.
                Dim fetch As UInteger = ReadUInt(source, inPos, 4)
                If (control And 1UI) = 1UI Then
                    control >>= 1
                    Dim matchOffset As UInteger
                    ' Low bits 00 mean a one-byte token with a distance in bits 2-7 and a length
                    ' of 3; for example, byte &H14 copies 3 bytes from 5 back.
                    If (fetch And 3UI) = 0UI Then
                        matchOffset = (fetch And 255UI) >> 2
                        CopyBytes(destination, outPos - CInt(matchOffset), destination, outPos, 3)
                        outPos += 3
                        inPos += 1
                    ElseIf (fetch And 2UI) = 0UI Then
                        matchOffset = (fetch And 65535UI) >> 2
                        CopyBytes(destination, outPos - CInt(matchOffset), destination, outPos, 3)
                        outPos += 3
                        inPos += 2
                    Else
                        Dim matchLength As UInteger
                        ' Low bits 10 mean a two-byte token whose length is bits 2-5 plus 3 and
                        ' whose distance is bits 6-15; for example, &H0086 gives length 4 and
                        ' distance 2.
                        If (fetch And 1UI) = 0UI Then
                            matchOffset = (fetch And 65535UI) >> 6
                            matchLength = ((fetch >> 2) And 15UI) + 3UI
                            CopyBytes(destination, outPos - CInt(matchOffset), destination, outPos, CInt(matchLength))
                            outPos += CInt(matchLength)
                            inPos += 2
                        ElseIf (fetch And 4UI) = 0UI Then
                            matchOffset = (fetch And 16777215UI) >> 8
                            matchLength = ((fetch >> 3) And 31UI) + 3UI
                            CopyBytes(destination, outPos - CInt(matchOffset), destination, outPos, CInt(matchLength))
                            outPos += CInt(matchLength)
                            inPos += 3
                        ElseIf (fetch And 8UI) = 0UI Then
                            matchOffset = fetch >> 15
                            If matchOffset <> 0UI Then
                                matchLength = ((fetch >> 4) And 2047UI) + 3UI
                                inPos += 4
                            Else
                                matchLength = ReadUInt(source, inPos + 4, 4)
                                matchOffset = ReadUInt(source, inPos + 8, 4)
                                inPos += 12
                            End If
                            CopyBytes(destination, outPos - CInt(matchOffset), destination, outPos, CInt(matchLength))
                            outPos += CInt(matchLength)
                        Else
                            Dim fillByte As Byte = CByte((fetch >> 16) And 255UI)
                            matchLength = (fetch >> 4) And 4095UI
                            If matchLength <> 0UI Then
                                inPos += 3
                            Else
                                matchLength = ReadUInt(source, inPos + 3, 4)
                                inPos += 7
                            End If
                            For index As Long = 0 To CLng(matchLength) - 1
                                destination(outPos) = fillByte
                                outPos += 1
                            Next
                        End If
                    End If
                Else
                    ' Copies four bytes ahead of need; the count below decides how many are real
                    ' literals, and later output overwrites the rest.
                    CopyBytes(source, inPos, destination, outPos, 4)
                    ' The literal run is the number of consecutive zero control bits from the
                    ' current one, at most 4. For example, low bits 1000 give 3 literals; a set
                    ' bit, whether a token or the top marker, ends the run.
                    Dim flags As Integer = CInt(control And 15UI)
                    Dim literalCount As Integer = 0
                    If flags Mod 2 = 0 Then
                        flags \= 2
                        If flags Mod 2 > 0 Then
                            literalCount = 1
                        Else
                            flags \= 2
                            literalCount = If(flags Mod 2 > 0, 2, If(flags = 0, 4, 3))
                        End If
                    End If
                    outPos += literalCount
                    inPos += literalCount
                    control >>= literalCount
                    ' Leaves the fast path once fewer than four output bytes remain; the tail
                    ' below writes them one at a time.
                    If outPos >= safeEnd Then
                        Exit Do
                    End If
                End If
            Loop

            ' In the tail every remaining byte is a literal. When control reaches 1, a control
            ' word still sits in the input, so four bytes are skipped and control is reset to the
            ' top bit alone, which spaces the skips 31 bytes apart.
            While outPos < outEnd
                If control = 1UI Then
                    inPos += 4
                    control = 2147483648UI
                End If
                If 1 > destOffset + length - outPos Then
                    Exit Sub
                End If
                destination(outPos) = source(inPos)
                outPos += 1
                inPos += 1
                control >>= 1
            End While
        End Sub

        ''' <summary>
        ''' Returns the number of bytes written, or 0 when the decompressed size is 0 or the header
        ''' matches neither layout. In the signature layout, data starts at offset+32, and the value
        ''' at offset+16 selects compressed data (1) or stored data (any other value).
        ''' </summary>
        Friend Shared Function Decompress(ByVal source As Byte(), ByVal offset As Integer, ByVal destination As Byte(), ByVal destOffset As Integer) As Integer
            Dim compressedSize As Integer = GetCompressedSize(source, offset)
            Dim decompressedSize As Integer = GetDecompressedSize(source, offset)
            If decompressedSize = 0 Then
                Return 0
            End If
            If ReadUInt(source, offset, 4) = 961696590UI Then
                If ReadUInt(source, offset + 16, 4) <> 1UI Then
                    CopyBytes(source, offset + 32, destination, destOffset, decompressedSize)
                Else
                    DecompressCore(source, offset + 32, compressedSize, destination, destOffset, decompressedSize)
                End If
                Return decompressedSize
            Else
                ' Accepts only first bytes that use the low two bits: bit 1 sets the field width
                ' and bit 0 selects compressed or stored data. The header is 2*width+1 long, so 3
                ' or 9 bytes.
                If (source(offset) And 252) = 0 Then
                    Dim width As Integer = If((source(offset) And 2) = 2, 4, 1)
                    Dim headerSize As Integer = 2 * width + 1
                    If (source(offset) And 1) = 1 Then
                        DecompressCore(source, offset + headerSize, compressedSize, destination, destOffset, decompressedSize)
                    Else
                        CopyBytes(source, offset + headerSize, destination, destOffset, decompressedSize)
                    End If
                    Return decompressedSize
                End If
            End If
            Return 0
        End Function
    End Class
End Namespace
