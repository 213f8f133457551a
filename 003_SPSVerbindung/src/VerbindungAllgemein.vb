Namespace Global.VerbindungAllgemein

    ''' <summary>
    ''' Base of SPSVerbindung.DataValue. The files name one format in several ways: each group has
    ''' one value, the other names are aliases of it.
    ''' </summary>
    Public Class DataValueV
        ''' <summary>
        ''' An alias has the same number as the first name of its group, so Format.Int = Format.i32
        ''' = 5, and neither Select Case nor a stored value can tell them apart. ToString of such a
        ''' value may give any name of the group.
        ''' </summary>
        Public Enum Format
            B = 0
            Bit = B
            Flag = B
            i8U = 1
            UnsignedByte = i8U
            [Byte] = i8U
            b8 = i8U
            i8 = 2
            SignedByte = i8
            s8 = i8
            i16 = 3
            SignedShort = i16
            Int16 = i16
            s16 = i16
            i16U = 4
            UnsignedShort = i16U
            UInt16 = i16U
            u16 = i16U
            i32 = 5
            SignedInt = i32
            Int32 = i32
            Int = i32
            s32 = i32
            i32U = 6
            UnsignedInt = i32U
            UInt32 = i32U
            u32 = i32U
            f = 7
            FloatingNumber = f
            [Single] = f
            float = f
            ST = 8
            [String] = ST
            Text = ST
            Bytes = 9
            ByteArray = Bytes
            DateAndTime = 10
            DateTime = DateAndTime
            DateValue = DateAndTime
            DBAnsicht = DateAndTime
            Int64 = 11
            UInt64 = 12
        End Enum
    End Class

    ''' <summary>
    ''' The area at the start of an address: E/I inputs, A/Q outputs, M flags, DB data blocks.
    ''' </summary>
    Public Class CArea
        Public Enum Area
            Undefined
            Input
            Output
            Flags
            DB
        End Enum

        ''' <summary>
        ''' Stays Undefined until SetArea recognises an address, and goes back to Undefined whenever
        ''' a later SetArea fails.
        ''' </summary>
        Private m_area As Area = Area.Undefined

        ''' <summary>
        ''' Only the leading letters decide, after Trim and ToUpper: "db5.dbw4" gives DB, "MW2"
        ''' Flags, "I0.3" Input and "Q4.0" Output, while "T5" sets Undefined and returns False. A
        ''' Nothing address throws at Trim.
        ''' </summary>
        Public Function SetArea(ByVal adresse As String) As Boolean
            adresse = adresse.Trim.ToUpper
            If adresse.StartsWith("DB") Then
                m_area = Area.DB
            ElseIf adresse.StartsWith("E") Or adresse.StartsWith("I") Then
                m_area = Area.Input
            ElseIf adresse.StartsWith("A") Or adresse.StartsWith("Q") Then
                m_area = Area.Output
            ElseIf adresse.StartsWith("M") Then
                m_area = Area.Flags
            Else
                m_area = Area.Undefined
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Bits of the type letter in Siemens syntax: DB5.DBW4 16, DB5.DBX0.1 1, MB3 8, MD4 32,
        ''' E0.3 1; 0 for an unknown type.
        ''' </summary>
        Public Function GetBitLengthSPS(ByVal adresse As String) As Integer
            ' IsDB reads the area stored by SetArea, so SetArea must have been called for the same
            ' address first.
            adresse = adresse.Trim.ToUpper
            If IsDB() Then
                ' Searching from index 2 skips the leading DB, so the type letter is the one after
                ' the second DB. OPC syntax such as "DB5,W4" has no second DB and gives 0.
                Dim i As Integer = adresse.IndexOf("DB", 2)
                If i = -1 Then Return 0
                Return BitsOfLetter(adresse.Substring(i + 2))
            End If
            Return BitsOfLetter(adresse.Substring(1))
        End Function

        ''' <summary>
        ''' Bits of the type letter in OPC syntax: DB5,W4 16, DB5,X0.1 1, DB5,DT0 64,
        ''' DB5,STRING10.12 96 (12 bytes), DB5,B0,4 8 (the count is applied by the caller), MB3 8.
        ''' </summary>
        Public Function GetBitLengthOPC(ByVal adresse As String) As Integer
            adresse = adresse.Trim.ToUpper
            If IsDB() Then
                Dim i As Integer = adresse.IndexOf(","c)
                ' Without a comma, i is set to the last digit of the block number. "DB12W4" has 6
                ' characters and "W4" remains after the digits, so i = 6 - 2 - 1 = 3 and the
                ' substring below is "W4". Siemens syntax "DB5.DBW4" leaves ".DBW4" there, which
                ' BitsOfLetter turns into 0.
                If i = -1 Then i = adresse.Length - adresse.Substring(2).TrimStart("0123456789".ToCharArray()).Length - 1
                adresse = adresse.Substring(i + 1)
                If adresse.StartsWith("STRING") Then
                    Dim p As Integer = adresse.IndexOf("."c)
                    Dim nBytes As Integer
                    ' The number after the dot is the string's byte count: "STRING10.12" gives 12
                    ' × 8 = 96. Without a dot, or without a number after it, the result is 0.
                    If p = -1 OrElse Not Integer.TryParse(adresse.Substring(p + 1), nBytes) Then Return 0
                    Return nBytes * 8
                End If
            Else
                adresse = adresse.Substring(1)
            End If
            ' Tested before BitsOfLetter, which would read the D of "DT0" as a 32-bit double word.
            If adresse.StartsWith("DT") Then Return 64
            Return BitsOfLetter(adresse)
        End Function

        Private Shared Function BitsOfLetter(ByVal typ As String) As Integer
            If typ.Length = 0 Then Return 0
            ' A digit right after the area means a bit address without a type letter, as in
            ' "E0.3".
            If Char.IsDigit(typ(0)) Then Return 1
            Select Case typ(0)
                Case "X"c : Return 1
                Case "B"c : Return 8
                Case "W"c : Return 16
                Case "D"c : Return 32
            End Select
            Return 0
        End Function

        ''' <summary>
        ''' libnodave's area numbers.
        ''' </summary>
        Public Function GetAreaCode() As Integer
            ' An area that SetArea did not recognise gives 0 rather than an exception.
            Select Case m_area
                Case Area.Input : Return libnodave.daveInputs
                Case Area.Output : Return libnodave.daveOutputs
                Case Area.Flags : Return libnodave.daveFlags
                Case Area.DB : Return libnodave.daveDB
            End Select
            Return 0
        End Function

        Public Function GetArea() As Area
            Return m_area
        End Function

        Public Function GetName() As String
            Select Case m_area
                Case Area.Input : Return "Eingänge"
                Case Area.Output : Return "Ausgänge"
                Case Area.Flags : Return "Merker"
                Case Area.DB : Return "Datenbaustein"
            End Select
            Return "Undefiniert"
        End Function

        ''' <summary>
        ''' The letters that SetArea reads again.
        ''' </summary>
        Public Function GetAreaShortName() As String
            Select Case m_area
                Case Area.Input : Return "E"
                Case Area.Output : Return "A"
                Case Area.Flags : Return "M"
                Case Area.DB : Return "DB"
            End Select
            Return ""
        End Function

        Public Function IsDB() As Boolean
            Return m_area = Area.DB
        End Function

        Public Function IsDefined() As Boolean
            Return m_area <> Area.Undefined
        End Function

        ''' <summary>
        ''' Compares only the stored areas, not the instances. A Nothing operand throws
        ''' NullReferenceException, so test for Nothing with Is.
        ''' </summary>
        Public Shared Operator =(ByVal a As CArea, ByVal b As CArea) As Boolean
            Return a.GetArea() = b.GetArea()
        End Operator

        Public Shared Operator <>(ByVal a As CArea, ByVal b As CArea) As Boolean
            Return Not a = b
        End Operator
    End Class

    ''' <summary>
    ''' What the SPS and the OPC UA groups both implement.
    ''' </summary>
    Public Interface IGruppe
        ''' <summary>
        ''' The value travels as an Opc.Ua.DataValue in both directions, and format names the type
        ''' it has.
        ''' </summary>
        Function ReadValue(ByVal ItemID As String, ByVal format As DataValueV.Format) As Opc.Ua.DataValue
        Function WriteValue(ByVal ItemID As String, ByVal format As DataValueV.Format, ByVal value As Opc.Ua.DataValue) As Boolean
    End Interface

End Namespace
