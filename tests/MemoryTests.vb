''' <summary>
''' Tests how CMemoryPart grows one block of PLC memory by the fewest bytes and refuses other areas.
''' It also tests how CMemory joins nearby addresses into one block and, with the simulated
''' protocol, reads without a PLC.
''' </summary>
Public Class MemoryTests

    Private Shared Function Adr(ByVal text As String) As CValueSPS
        Dim v As New CValueSPS
        Assert.True(v.SetValueSPS(text, DataValueV.Format.Int16))
        Return v
    End Function

    <Fact>
    Public Sub PartsGrowByTheLeastBytesAndKeepAreasApart()
        Dim part As New CMemoryPart(Adr("MD10"), New SPSClient(Nothing))
        part.AddNewValue(Adr("MD10"), Nothing, Nothing)
        ' MD10 covers bytes 10 to 13. MW12 lies inside and needs 0 more bytes, MW14 and MW8 each
        ' need 2, and another area gives -1.
        Assert.Equal(0, part.CheckNewValue(Adr("MW12")))
        Assert.Equal(2, part.CheckNewValue(Adr("MW14")))
        Assert.Equal(2, part.CheckNewValue(Adr("MW8")))
        Assert.Equal(-1, part.CheckNewValue(Adr("DB1.DBW10")))
        Assert.Equal(2, part.AddNewValue(Adr("MW8"), Nothing, Nothing))
        Assert.True(part.IsMemoryPartOf(Adr("MW8")))
        Assert.False(part.IsMemoryPartOf(Adr("MW14")))

        Dim inputs As New CMemoryPart(Adr("ED10"), New SPSClient(Nothing))
        inputs.AddNewValue(Adr("ED10"), Nothing, Nothing)
        ' EB14 adjoins ED10 and needs 1 byte, while EB15, one byte further, is refused.
        Assert.Equal(1, inputs.CheckNewValue(Adr("EB14")))
        Assert.Equal(-1, inputs.CheckNewValue(Adr("EB15")))
        Assert.Equal(-1, part.CheckNewValue(Adr("MB250")))
    End Sub

    <Fact>
    Public Sub MemoryJoinsNearAddressesIntoOnePartAndCountsBytesUpWithoutPlc()
        Dim settings As New DialogEinstellungenSPS
        settings.p_nSPSProtokoll = DialogEinstellungenSPS.SIMULIERT
        Dim client As New SPSClient(settings)
        Dim mem As New CMemory(client)
        mem.AddAdress(Adr("MW10"), "a", Nothing)
        mem.AddAdress(Adr("MW14"), "b", Nothing)
        mem.AddAdress(Adr("DB1.DBW0"), "c", Nothing)
        Assert.Equal(0, mem.Update())
        ' After one Update every simulated byte holds 1, so words read &H0101. This includes MW12,
        ' which was never added but lies inside the joined part from MW10 to MW15.
        Assert.Equal(CShort(&H101), mem.GetValue(Adr("MW12")).m_value)
        Assert.Equal(CShort(&H101), mem.GetValue(Adr("DB1.DBW0")).m_value)
    End Sub
End Class
