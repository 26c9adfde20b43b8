Imports System
Imports System.Runtime.InteropServices

Namespace Pelvera.DocKIT.Utilities.FileSystem

    ''' <summary>
    ''' Mirrors the 16-byte COM variant: type tag at offset 0, value from offset 8, so every field
    ''' at 8 reads the same bytes. A decimal fills all 16 bytes from offset 0.
    ''' </summary>
    <StructLayout(LayoutKind.Explicit, Size:=16)> _
    Friend Structure [Variant]
        <FieldOffset(0)> _
        Private vt As Short

        <FieldOffset(8)> _
        Private Ptr As IntPtr

        <FieldOffset(8)> _
        Private [Long] As Long

        <FieldOffset(8)> _
        Private [Double] As Double

        <FieldOffset(0)> _
        Private [Decimal] As Decimal

        <FieldOffset(8)> _
        Private byteValue As Byte


        Public Function GetUniString() As String
            Return Marshal.PtrToStringUni(Me.Ptr)
        End Function

        Public Function GetAnsiString() As String
            Return Marshal.PtrToStringAnsi(Me.Ptr)
        End Function

        Public Function GetDate() As DateTime
            ' Reads the value as 100-ns ticks since 1601 UTC, returned as local time.
            Return DateTime.FromFileTime(Me.[Long])
        End Function

        Public Function GetBinaryDate() As DateTime
            Return DateTime.FromBinary(Me.[Long])
        End Function

        Public Function GetInteger() As Integer
            ' Reads the low four bytes as a signed 32-bit value.
            Return CInt((Me.[Long] << 32) >> 32)
        End Function

        Public Function GetDouble() As Integer
            ' CInt rounds half to even, so 2.5 gives 2.
            Return CInt(Me.[Double])
        End Function

        Public Function GetDecimal() As Integer
            Return Convert.ToInt32(Me.[Decimal])
        End Function

        Public Function GetBoolean() As Boolean
            ' Any nonzero value gives True.
            Return Convert.ToBoolean(Me.[Long])
        End Function

    End Structure

End Namespace
