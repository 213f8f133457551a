' Converts between raw big-endian byte sequences and typed .NET values. The Set methods decode
' bytes into m_value and record the matching Format tag in dataformat. The shared Build methods
' decode the same layouts from an array at an offset and return the value without touching
' instance state. The shared GetS7 methods encode values back into byte arrays. Multi-byte
' integers put the most significant byte first, strings carry a two-byte header (maximum length,
' then current length), and date-times use BCD digits decoded and encoded by BCDToInt and
' IntToBCD.
Imports System.Collections.Generic
Imports System.Linq
Imports VerbindungAllgemein
Imports System.Text

Public Class DataValue
    Inherits VerbindungAllgemein.DataValueV
    ''' <summary>
    ''' Holds the last decoded value as a boxed object; whichever Set method runs last overwrites
    ''' it, along with dataformat.
    ''' </summary>
    Public m_value As Object = Nothing
    Public dataformat As Format = Nothing

    Public Sub SetBit(byte1 As Byte, pos As Integer)
        ' Valid positions are 0 to 7; 1 << 8 gives 256, and CByte throws an OverflowException for
        ' that. The stored result is the Integer 1 or 0, not a Boolean.
        Dim bitByte As Byte = CByte(1 << pos)
        m_value = IIf(((byte1 And bitByte) > 0), 1, 0)
        dataformat = Format.bit
    End Sub
    Public Sub SetByte(byte1 As Byte)
        m_value = byte1
        dataformat = Format.b8
    End Sub
    Public Sub SetSByte(byte1 As SByte)
        m_value = byte1
        dataformat = Format.s8
    End Sub
    Public Sub SetSByte(byte1 As Byte)
        Dim value As SByte
        If (byte1 > 127) Then
            ' Two's complement by hand: for 200, (199 Xor 255) = 56, negated gives -56, which is
            ' the same as 200 - 256.
            value = CSByte(((byte1 - 1) Xor 255) * -1)
        Else
            value = CSByte(byte1)
        End If
        m_value = value
        dataformat = Format.s8
    End Sub
    'convert 1 value in the array to byte
    Public Shared Function BuildByte(array As Byte(), start As Integer) As Byte
        Return array(start)
    End Function

    Public Shared Function GetS7Byte(value As Byte) As Byte()
        ' Returns the two bytes BitConverter yields for the value widened to Int16, in host byte
        ' order with no reversal.
        Return BitConverter.GetBytes(CType(value, Int16))
    End Function
    'convert 2 values in the array to short
    Public Sub SetInt16(byte1 As Byte, byte2 As Byte)
        Dim value As Int16
        Dim int As UInt16 = byte1
        ' byte1 is the high byte, so 0x12, 0x34 gives 0x1234 = 4660.
        int = (int << 8) + byte2
        If (int > 32767) Then
            ' Values above 32767 are negative: 0xFFFE = 65534 gives (65533 Xor 65535) = 2, so -2.
            value = CShort(((int - 1) Xor 65535) * -1)
        Else
            value = CShort(int)
        End If
        m_value = value
        dataformat = Format.s16
    End Sub
    'convert 2 values in the array to short
    Public Shared Function BuildInt16(array As Byte(), start As Integer) As Short
        Dim value As Int16
        Dim int As UInt16 = array(start)
        int = (int << 8) + array(start + 1)
        If (int > 32767) Then
            value = CShort(((int - 1) Xor 65535) * -1)
        Else
            value = CShort(int)
        End If
        Return value
    End Function
    Public Shared Function GetS7Int16(value As Int16) As Byte()
        Dim bytes() As Byte = BitConverter.GetBytes(value)
        ' BitConverter writes in host order, so a little-endian host reverses the bytes to put the
        ' high byte first. This matches the order that SetInt16 and BuildInt16 read.
        If BitConverter.IsLittleEndian Then
            Array.Reverse(bytes)
        End If
        Return bytes
    End Function

    Public Sub SetUInt16(byte1 As Byte, byte2 As Byte)
        Dim value As UInt16 = byte1
        value = (value << 8) + byte2
        m_value = value
        dataformat = Format.u16
    End Sub
    'convert 4 values in the array to int
    Public Sub SetInt32(byte1 As Byte, byte2 As Byte, byte3 As Byte, byte4 As Byte)
        Dim value As Int32
        Dim int As UInt32 = CUInt(byte1)
        int = (int << 8) + byte2
        int = (int << 8) + byte3
        int = (int << 8) + byte4
        If (int > 2147483647) Then
            ' Same sign fold as the 16-bit case, done in Long arithmetic: FF FF FF FE gives
            ' (4294967293 Xor 4294967295) = 2, so -2.
            value = CType((((int - 1) Xor 4294967295) * -1), Int32)
        Else
            value = CType(int, Int32)
        End If
        m_value = value
        dataformat = Format.s32
    End Sub
    'convert 4 values in the array to int
    Public Shared Function BuildInt32(array As Byte(), start As Integer) As Integer
        Dim value As Int32
        Dim int As UInt32 = CUInt(array(start))
        int = (int << 8) + array(start + 1)
        int = (int << 8) + array(start + 2)
        int = (int << 8) + array(start + 3)
        If (int > 2147483647) Then
            value = CType((((int - 1) Xor 4294967295) * -1), Int32)
        Else
            value = CType(int, Int32)
        End If
        Return value
    End Function
    Public Shared Function GetS7Int32(value As Int32) As Byte()
        Dim bytes() As Byte = BitConverter.GetBytes(value)
        If BitConverter.IsLittleEndian Then
            Array.Reverse(bytes)
        End If
        Return bytes
    End Function

    Public Sub SetUInt32(byte1 As Byte, byte2 As Byte, byte3 As Byte, byte4 As Byte)
        Dim value As UInt32 = CUInt(byte1)
        ' Bytes are combined high byte first with no sign handling, so FF FF FF FF stays
        ' 4294967295.
        value = (value << 8) + byte2
        value = (value << 8) + byte3
        value = (value << 8) + byte4
        m_value = value
        dataformat = Format.u32
    End Sub
    'convert 4 values in the array to single
    Public Sub SetSingle(byte1 As Byte, byte2 As Byte, byte3 As Byte, byte4 As Byte)
        ' byte1 is the most significant byte. The bytes are passed in reverse so that
        ' BitConverter, reading little-endian on such hosts, rebuilds the IEEE single.
        Dim value As Single = BitConverter.ToSingle(New Byte() {byte4, byte3, byte2, byte1}, 0)
        m_value = value
        dataformat = Format.float
    End Sub

    'convert string
    Public Sub SetString(array As List(Of Byte), start As Integer)
        SetString(array.ToArray(), start)
    End Sub
    Public Sub SetString(array As Byte(), start As Integer)
        ' "###" stays as the value when the buffer is too short for the header or the characters,
        ' while dataformat is still set to st.
        m_value = "###"
        If start + 1 < array.Count Then
            Dim length As Byte = array(start)
            Dim lengthcurrent As Byte = array(start + 1)
            'check real length
            If lengthcurrent > length Then
                lengthcurrent = length
            End If
            ' Example: {10, 3, 65, 66, 67} at start 0 passes because 0 + 3 + 1 = 4 < 5, and the
            ' loop reads indices 2 to 4, giving "ABC".
            If start + lengthcurrent + 1 < array.Count Then
                Dim s As New StringBuilder(lengthcurrent)
                For i As Integer = start + 2 To start + lengthcurrent + 1
                    ' Each byte becomes the character whose code equals the byte value, with no
                    ' encoding applied.
                    s.Append(ChrW(array(i)))
                Next
                m_value = s.ToString()
            End If
        End If
        dataformat = Format.st
    End Sub
    Public Shared Function BuildString(array As Byte(), start As Integer) As [String]
        If start + 1 < array.Count Then
            Dim length As Byte = array(start)
            Dim lengthcurrent As Byte = array(start + 1)
            'check real length
            If lengthcurrent > length Then
                lengthcurrent = length
            End If
            If start + lengthcurrent + 1 < array.Count Then
                Dim s As New StringBuilder(lengthcurrent)
                For i As Integer = start + 2 To start + lengthcurrent + 1
                    s.Append(ChrW(array(i)))
                Next
                Return s.ToString()
            End If
        End If
        ' Unlike SetString, a buffer that is too short yields Nothing rather than "###".
        Return Nothing
    End Function

    Public Shared Function GetS7String(strText As String, nLength As Byte) As Byte()
        Dim bytes As New List(Of Byte)()
        bytes.Add(nLength)
        ' CByte throws an OverflowException for a text longer than 255 characters or a character
        ' code above 255. A text longer than nLength gets no padding, and its current-length byte
        ' then exceeds the maximum byte.
        bytes.Add(CType(strText.Length, Byte))
        For i As Integer = 0 To strText.Length - 1
            bytes.Add(CByte(AscW(strText(i))))
        Next
        ' Pads with zeros so the text area is always nLength bytes when the text fits, giving 2 +
        ' nLength bytes in all.
        For i As Integer = strText.Length To nLength - 1
            bytes.Add(0)
        Next
        Return bytes.ToArray()
    End Function

    Public Sub SetBytes(array As List(Of Byte), start As Integer, ByRef count As Integer)
        m_value = array.GetRange(start, count).ToArray()
        dataformat = Format.bytes
    End Sub
    Public Sub SetBytes(array As Byte())
        m_value = array
        dataformat = Format.bytes
    End Sub

    'convert datetime
    Public Sub SetDateTime(array As List(Of Byte), start As Integer)
        SetDateTime(array.ToArray(), start)
    End Sub
    Public Sub SetDateTime(array As Byte(), start As Integer)
        ' Needs all eight bytes; if fewer are present, m_value keeps its previous content.
        If start + 7 < array.Count Then
            Dim year As Integer = BCDToInt(array(start))
            ' The two-digit year 90 to 99 maps to the 1900s, and 0 to 89 maps to the 2000s.
            If year >= 90 Then
                year = year + 1900
            Else
                year = year + 2000
            End If
            Dim mon As Integer = BCDToInt(array(start + 1))
            Dim day As Integer = BCDToInt(array(start + 2))
            Dim hour As Integer = BCDToInt(array(start + 3))
            Dim min As Integer = BCDToInt(array(start + 4))
            Dim sec As Integer = BCDToInt(array(start + 5))
            Dim msec As Integer = BCDToInt(array(start + 6))
            ' Only the high nibble of the last byte is used, as the third millisecond digit; the
            ' low nibble is ignored. Byte 6 = 0x12 with high nibble 3 gives 123 ms.
            Dim usec As Integer = BCDToInt(array(start + 7) >> 4)
            Try
                m_value = New DateTime(year, mon, day, hour, min, sec, msec * 10 + usec)
            Catch ex As Exception
                ' Out-of-range fields, such as month 0, make the DateTime constructor throw, and a
                ' fixed fallback date is stored instead.
                m_value = New DateTime(1990, 1, 1, 0, 0, 0, 0)
            End Try
        End If
        dataformat = Format.datetime
    End Sub
    Public Shared Function GetS7DateTime(datetime As System.DateTime) As Byte()
        Dim bytes(7) As Byte
        Dim year As Integer = datetime.Year Mod 100
        bytes(0) = CByte(IntToBCD(year))
        bytes(1) = CByte(IntToBCD(datetime.Month))
        bytes(2) = CByte(IntToBCD(datetime.Day))
        bytes(3) = CByte(IntToBCD(datetime.Hour))
        bytes(4) = CByte(IntToBCD(datetime.Minute))
        bytes(5) = CByte(IntToBCD(datetime.Second))
        ' 456 ms splits into byte 6 = BCD 45 = 0x45 and a high nibble of 6 in byte 7.
        Dim msec As Integer = datetime.Millisecond \ 10
        Dim usec As Byte = CByte(datetime.Millisecond Mod 10)
        bytes(6) = CByte(IntToBCD(msec))
        ' DayOfWeek counts Sunday as 0, so the low nibble holds 1 for Sunday through 7 for
        ' Saturday.
        Dim day_week As Integer = datetime.DayOfWeek + 1
        bytes(7) = CByte((usec << 4) + IntToBCD(day_week))
        Return bytes
    End Function

    Public Shared Function IntToBCD(j As Integer) As [Int16]
        If j > 999 Or j < 0 Then
            Throw New ArgumentOutOfRangeException("j")
        End If
        Dim result As Short = 0
        Dim pos As Short = 0
        ' Places each decimal digit in its own nibble, lowest digit first: 123 becomes 0x123 =
        ' 291. Zero skips the loop and returns 0.
        While j > 0
            result = result + ((j Mod 10) << pos)
            pos = pos + 4
            j = j \ 10
        End While
        Return result
    End Function
    Public Shared Function BCDToInt(j As Short) As Integer
        Dim result As Integer = 0
        Dim mult As Integer = 1
        ' Reads nibbles as decimal digits until the remaining value is zero: 0x45 gives 5 + 4 * 10
        ' = 45.
        While j > 0
            result = result + ((j And 15) * mult)
            j >>= 4
            mult *= 10
        End While
        Return result
    End Function
End Class
