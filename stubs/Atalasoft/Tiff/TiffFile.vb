' Read copies the whole stream into memory, checks the eight-byte header with IsTiff, takes the
' byte order from the first byte and follows the chain of directories from the offset in bytes 4
' to 7, adding one TiffDirectory to the cleared Images per directory. A directory is a two-byte
' entry count, twelve-byte entries and a four-byte offset to the next one; a repeated offset, the
' end of the data or the directory cap ends the walk. _ReadValue reads a value inline when it fits
' in four bytes, else from the offset stored there, and decodes it by type; an unknown type, a
' zero count or a value past the data adds no tag.
Imports System.IO
Imports System.Text
Imports Atalasoft.Imaging.Metadata

' Stand-in for the imaging SDK's TiffFile (Atalasoft.Imaging.Codec.Tiff): reads the directories (pages) of a
' TIFF file and every tag in them, as the TIFF 6.0 specification lays them out (classic TIFF, either byte order).
Namespace Atalasoft.Imaging.Codec.Tiff

    ''' <summary>
    ''' The pages of a TIFF file and their tags.
    ''' </summary>
    Public Class TiffFile

        Private Const _maximumDirectories As Integer = 100000

        Public ReadOnly Property Images As New List(Of TiffDirectory)

        ''' <summary>
        ''' Reads the pages' tags from the stream; a stream that is no TIFF throws.
        ''' </summary>
        Public Sub Read(stream As Stream)
            Images.Clear()
            Dim data As Byte()
            Using memory As New MemoryStream()
                stream.CopyTo(memory)
                data = memory.ToArray()
            End Using
            If Not IsTiff(data) Then Throw New InvalidDataException("The data is not a TIFF file.")
            Dim littleEndian As Boolean = data(0) = &H49
            Dim offset As Long = _UInt32(data, 4, littleEndian)
            Dim seen As New HashSet(Of Long)
            While offset <> 0 AndAlso offset + 2 <= data.Length AndAlso seen.Add(offset) AndAlso seen.Count <= _maximumDirectories
                Dim count As Integer = _UInt16(data, CInt(offset), littleEndian)
                Dim directory As New TiffDirectory()
                For i As Integer = 0 To count - 1
                    Dim entry As Integer = CInt(offset) + 2 + 12 * i
                    If entry + 12 > data.Length Then Exit For
                    Dim tag As Integer = _UInt16(data, entry, littleEndian)
                    Dim type As Integer = _UInt16(data, entry + 2, littleEndian)
                    Dim valueCount As Long = _UInt32(data, entry + 4, littleEndian)
                    Dim value As Object = _ReadValue(data, entry, type, valueCount, littleEndian)
                    If value IsNot Nothing Then directory.Tags.Add(New TiffTag(CType(tag, TiffTagID), value))
                Next
                Images.Add(directory)
                Dim nextEntry As Long = offset + 2 + 12L * count
                offset = If(nextEntry + 4 <= data.Length, _UInt32(data, CInt(nextEntry), littleEndian), 0)
            End While
        End Sub

        Friend Shared Function IsTiff(data As Byte()) As Boolean
            If data.Length < 8 Then Return False
            Return (data(0) = &H49 AndAlso data(1) = &H49 AndAlso data(2) = 42 AndAlso data(3) = 0) OrElse
                (data(0) = &H4D AndAlso data(1) = &H4D AndAlso data(2) = 0 AndAlso data(3) = 42)
        End Function

        Private Shared Function _TypeSize(type As Integer) As Integer
            Select Case type
                Case 1, 2, 6, 7 : Return 1
                Case 3, 8 : Return 2
                Case 4, 9, 11, 13 : Return 4
                Case 5, 10, 12 : Return 8
                Case Else : Return 0
            End Select
        End Function

        Private Shared Function _ReadValue(data As Byte(), entry As Integer, type As Integer, count As Long, littleEndian As Boolean) As Object
            Dim size As Integer = _TypeSize(type)
            If size = 0 OrElse count <= 0 Then Return Nothing
            Dim length As Long = size * count
            Dim position As Long = If(length <= 4, entry + 8, _UInt32(data, entry + 8, littleEndian))
            If position + length > data.Length Then Return Nothing
            Dim start As Integer = CInt(position)
            Select Case type
                Case 1, 7
                    Dim bytes(CInt(count) - 1) As Byte
                    Array.Copy(data, start, bytes, 0, CInt(count))
                    Return bytes
                Case 2
                    Return Encoding.ASCII.GetString(data, start, CInt(count)).TrimEnd(ChrW(0))
                Case Else
                    Dim values(CInt(count) - 1) As Object
                    For i As Integer = 0 To CInt(count) - 1
                        Dim at As Integer = start + i * size
                        Select Case type
                            Case 3 : values(i) = CInt(_UInt16(data, at, littleEndian))
                            Case 8 : values(i) = CInt(CShort(_UInt16(data, at, littleEndian) - If(_UInt16(data, at, littleEndian) > 32767, 65536, 0)))
                            Case 4, 13 : values(i) = _UInt32(data, at, littleEndian)
                            Case 9 : values(i) = CLng(CInt(_UInt32(data, at, littleEndian) - If(_UInt32(data, at, littleEndian) > Integer.MaxValue, 4294967296L, 0L)))
                            Case 5 : values(i) = _Rational(_UInt32(data, at, littleEndian), _UInt32(data, at + 4, littleEndian))
                            Case 10
                                Dim numerator As Long = _UInt32(data, at, littleEndian)
                                Dim denominator As Long = _UInt32(data, at + 4, littleEndian)
                                If numerator > Integer.MaxValue Then numerator -= 4294967296L
                                If denominator > Integer.MaxValue Then denominator -= 4294967296L
                                values(i) = _Rational(numerator, denominator)
                            Case 6 : values(i) = CInt(CSByte(If(data(at) > 127, CInt(data(at)) - 256, CInt(data(at)))))
                            Case 11 : values(i) = CDbl(BitConverter.ToSingle(_Ordered(data, at, 4, littleEndian), 0))
                            Case 12 : values(i) = BitConverter.ToDouble(_Ordered(data, at, 8, littleEndian), 0)
                        End Select
                    Next
                    If count = 1 Then Return values(0)
                    Return values
            End Select
        End Function

        Private Shared Function _Rational(numerator As Long, denominator As Long) As Double
            If denominator = 0 Then Return 0
            Return CDbl(numerator) / CDbl(denominator)
        End Function

        Private Shared Function _Ordered(data As Byte(), at As Integer, length As Integer, littleEndian As Boolean) As Byte()
            Dim bytes(length - 1) As Byte
            Array.Copy(data, at, bytes, 0, length)
            If littleEndian <> BitConverter.IsLittleEndian Then Array.Reverse(bytes)
            Return bytes
        End Function

        Private Shared Function _UInt16(data As Byte(), at As Integer, littleEndian As Boolean) As Integer
            If littleEndian Then Return data(at) Or (CInt(data(at + 1)) << 8)
            Return (CInt(data(at)) << 8) Or data(at + 1)
        End Function

        Private Shared Function _UInt32(data As Byte(), at As Integer, littleEndian As Boolean) As Long
            If littleEndian Then Return data(at) Or (CLng(data(at + 1)) << 8) Or (CLng(data(at + 2)) << 16) Or (CLng(data(at + 3)) << 24)
            Return (CLng(data(at)) << 24) Or (CLng(data(at + 1)) << 16) Or (CLng(data(at + 2)) << 8) Or data(at + 3)
        End Function

    End Class

End Namespace
