''' <summary>
''' Tests DataValue's conversions between S7 byte layouts and .NET values in both directions. Signed
''' integers are two's complement with the most significant byte first. Also covered are IEEE
''' single, BCD date-and-time and S7 strings with their length header.
''' </summary>
Public Class DataValueTests

    <Fact>
    Public Sub SignedValuesUseTwosComplementMostSignificantByteFirst()
        Dim v As New DataValue
        v.SetSByte(CByte(&H80))
        Assert.Equal(CSByte(-128), v.m_value)
        v.SetInt16(&HFF, &HFE)
        Assert.Equal(CShort(-2), v.m_value)
        v.SetInt32(&HFF, &HFF, &HFF, &HFF)
        Assert.Equal(-1, v.m_value)
        Assert.Equal(New Byte() {&HFF, &HFE}, DataValue.GetS7Int16(-2))
        Assert.Equal(-123456, DataValue.BuildInt32(DataValue.GetS7Int32(-123456), 0))
        ' 3F C0 00 00 is 1.5 in IEEE single precision, high byte first.
        v.SetSingle(&H3F, &HC0, 0, 0)
        Assert.Equal(1.5F, v.m_value)
    End Sub

    <Fact>
    Public Sub DateAndTimeIsBcdWithMillisecondsAndTwoDigitYear()
        Dim t As New DateTime(2024, 2, 29, 13, 45, 59, 123)
        Dim b As Byte() = DataValue.GetS7DateTime(t)
        ' Each field is two BCD digits, and 123 ms fill the last byte and a half. The final nibble
        ' 5 is the weekday: Thursday, counting Sunday as 1.
        Assert.Equal(New Byte() {&H24, &H2, &H29, &H13, &H45, &H59, &H12, &H35}, b)
        Dim v As New DataValue
        v.SetDateTime(b, 0)
        Assert.Equal(t, v.m_value)
        v.SetDateTime(New Byte() {&H95, 0, 1, 0, 0, 0, 0, 0}, 0)
        Assert.Equal(New DateTime(1990, 1, 1), v.m_value)
    End Sub

    <Fact>
    Public Sub S7StringHasMaximumAndCurrentLengthBeforeTheText()
        Dim b As Byte() = DataValue.GetS7String("AB", 4)
        Assert.Equal(New Byte() {4, 2, 65, 66, 0, 0}, b)
        Dim v As New DataValue
        v.SetString(b, 0)
        Assert.Equal("AB", v.m_value)
        v.SetString(New Byte() {2, 5, 65, 66}, 0)
        Assert.Equal("AB", v.m_value)
        ' Only one text byte follows a current length of 3, and the result is ###.
        v.SetString(New Byte() {4, 3, 65}, 0)
        Assert.Equal("###", v.m_value)
    End Sub
End Class
