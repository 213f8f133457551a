''' <summary>
''' Checks how CValueSPS turns PLC address text into area code, DB number, byte, bit and length,
''' once for Siemens notation through SetValueSPS and once for OPC notation through SetValueOPC.
''' Each valid address is read back field by field through the getters. Each invalid one must make
''' the setter return False and leave GetLastError holding the resource text named in the test. The
''' OPC test also feeds GetAdressOPC output into a fresh instance, so the notation has to survive a
''' round trip.
''' </summary>
Public Class AddressTests

    <Fact>
    Public Sub SiemensSyntaxGivesAreaDbByteBitAndLength()
        Dim v As New CValueSPS
        Assert.True(v.SetValueSPS("db5.dbw4", DataValueV.Format.Int16))
        Assert.Equal(&H84, v.GetArea().GetAreaCode())
        ' A word address carries no bit, which reads as -1, and DBW spans 2 bytes.
        Assert.Equal(Tuple.Create(5, 4, -1, 2), Tuple.Create(v.GetDB(), v.GetByte(), v.GetBit(), v.GetLenght()))
        Assert.True(v.SetValueSPS("DB5.DBX0.1", DataValueV.Format.Bit))
        Assert.Equal(Tuple.Create(5, 0, 1, 1), Tuple.Create(v.GetDB(), v.GetByte(), v.GetBit(), v.GetLenght()))
        Assert.True(v.SetValueSPS("MD4", DataValueV.Format.Int32))
        ' Flag addresses have no DB, so it reads as -1, and MD spans 4 bytes.
        Assert.Equal(Tuple.Create(&H83, -1, 4, 4), Tuple.Create(v.GetArea().GetAreaCode(), v.GetDB(), v.GetByte(), v.GetLenght()))
        ' A leading % is accepted and dropped from the stored text, and E selects the inputs area.
        Assert.True(v.SetValueSPS("%E0.3", DataValueV.Format.Bit))
        Assert.Equal(Tuple.Create(&H81, 0, 3), Tuple.Create(v.GetArea().GetAreaCode(), v.GetByte(), v.GetBit()))
        Assert.Equal("E0.3", v.GetAdressSPS())
    End Sub

    ''' <summary>
    ''' Every row parses with format Int16. The expected text is looked up through SPSText, so the
    ''' comparison holds in whichever language the resources load.
    ''' </summary>
    <Theory>
    <InlineData("M", "Adresse_zu_kurz_Mindestens_3_Zeichen_noetig")>
    <InlineData("X10", "Erstes_Zeichen_in_der_Adresse_ist_ungueltig")>
    <InlineData("MY10", "Typ_der_Adresse_ist_ungueltig")>
    <InlineData("DB5DBW4", "Fehlende_Angabe_von_Punkt_bei_DB")>
    <InlineData("MW3", "Gerade_Byteadresse_erforderlich")>
    <InlineData("M0.8", "Wert_von_Bit_muss_zwischen_0_und_7_sein")>
    <InlineData("MB1.2", "Unerlaubter_Punkt")>
    <InlineData("DBX.DBW4", "Ungueltige_DB_Nummer")>
    Public Sub SiemensSyntaxErrorsNameTheFault(ByVal adresse As String, ByVal text As String)
        Dim v As New CValueSPS
        Assert.False(v.SetValueSPS(adresse, DataValueV.Format.Int16))
        Assert.Equal(SPSText(text), v.GetLastError())
    End Sub

    <Fact>
    Public Sub OpcSyntaxParsesStringsByteArraysAndParsesItsOwnOutputAgain()
        Dim v As New CValueSPS
        ' After STRING, the number before the dot is the byte and the one after it is the length:
        ' byte 10, 12 characters.
        Assert.True(v.SetValueOPC("DB5,STRING10.12", DataValueV.Format.String))
        Assert.Equal(Tuple.Create(5, 10, 12), Tuple.Create(v.GetDB(), v.GetByte(), v.GetLenght()))
        Assert.Equal("DB5,STRING10.12", v.GetAdressOPC())
        Assert.True(v.SetValueOPC("DB5,B0,4", DataValueV.Format.Bytes))
        Assert.Equal(4, v.GetLenght())
        ' GetLastError is passed as the assertion message, so a failure shows the parser's reason.
        Assert.True(v.SetValueOPC("DB5,B3,2", DataValueV.Format.Bytes), v.GetLastError())
        Assert.Equal("DB5,B3,2", v.GetAdressOPC())
        ' An X address switches the stored format to Bit even though Int was asked for.
        Assert.True(v.SetValueOPC("DB5,X0.1", DataValueV.Format.Int))
        Assert.Equal(DataValueV.Format.Bit, v.GetFormat())
        Assert.Equal("DB5,B0", v.GetAdressOPCByteFromBit())
        ' Round trip over a DB word, a date-and-time, a flag byte, a flag double word and a bit:
        ' the text a parsed address gives back must parse to the same text.
        For Each adr As String In {"DB5,W4", "DB5,DT0", "MB3", "MD4", "DB5,X0.1"}
            Assert.True(v.SetValueOPC(adr, DataValueV.Format.Int), adr)
            Dim again As New CValueSPS
            Assert.True(again.SetValueOPC(v.GetAdressOPC(), DataValueV.Format.Int), adr)
            Assert.Equal(adr, again.GetAdressOPC())
        Next
    End Sub

    ''' <summary>
    ''' Address and format must agree. STRING needs String and a size suffix needs Bytes. A
    ''' non-numeric size counts as missing, and Siemens dot syntax is refused here.
    ''' </summary>
    <Theory>
    <InlineData("DB5,STRING0.4", DataValueV.Format.Int, "Format_nicht_als_String_angegeben")>
    <InlineData("DB5,B0", DataValueV.Format.String, "Keine_Bezeichnung_STRING_in_Adresse")>
    <InlineData("DB5,B0,4", DataValueV.Format.Int, "Format_nicht_als_Bytes_angegeben")>
    <InlineData("DB5,B0", DataValueV.Format.Bytes, "Keine_Bezeichnung_size_in_Adresse")>
    <InlineData("DB5,B0,x", DataValueV.Format.Bytes, "Keine_Bezeichnung_size_in_Adresse")>
    <InlineData("DB5.DBW4", DataValueV.Format.Int, "Typ_der_Adresse_ist_ungueltig")>
    Public Sub OpcSyntaxErrorsNameTheFault(ByVal adresse As String, ByVal format As DataValueV.Format, ByVal text As String)
        Dim v As New CValueSPS
        Assert.False(v.SetValueOPC(adresse, format))
        Assert.Equal(SPSText(text), v.GetLastError())
    End Sub
End Class
