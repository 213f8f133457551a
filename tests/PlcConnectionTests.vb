''' <summary>
''' These tests drive the PLC settings dialog and SPSClient against a Simulator.PlcServer that each
''' test starts in its constructor and stops in Dispose. The dialog tests click a button and read
''' the text lines of the dialog's output list. The client tests collect NewMessage texts, poll a
''' byte into a label, and write and read a data block word. They then close the connection and
''' expect a read to return Nothing. PlcSettings(port, slot) gives both the dialog and the client
''' their settings.
''' </summary>
Public Class PlcConnectionTests
    Implements IDisposable

    Private ReadOnly m_plc As New Simulator.PlcServer(0, 0, 2)

    Public Sub New()
        m_plc.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_plc.Stop()
    End Sub

    ''' <summary>
    ''' Controls.Find searches nested containers too. Indexing (0) throws if the list is missing.
    ''' Each item's text becomes one line.
    ''' </summary>
    Private Shared Function Output(ByVal dlg As DialogEinstellungenSPS) As String
        Dim list As ListView = CType(dlg.Controls.Find("ListViewOutput", True)(0), ListView)
        Return String.Join(vbLf, list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
    End Function

    <Fact>
    Public Sub PruefenReportsSuccessForSlot2AndTheRefusalForSlot5()
        For Each slot As Integer In {2, 5}
            Using dlg As DialogEinstellungenSPS = PlcSettings(m_plc.Port, slot)
                ' Button.PerformClick only raises Click when the button can be selected, so the
                ' dialog must be shown first.
                dlg.Show()
                CType(dlg.Controls.Find("btPruefen", True)(0), Button).PerformClick()
                Dim text As String = Output(dlg)
                If slot = 2 Then
                    Assert.Contains(SPSText("Verbindung_erfolgreich_getestet"), text)
                Else
                    Assert.Contains(SPSText("Keine_Verbindung_mit_dieser_Konfiguration"), text)
                    ' In the refused case, the output also carries libnodave's own text for
                    ' daveResRefused.
                    Assert.Contains(libnodave.daveStrerror(libnodave.daveResRefused), text)
                End If
            End Using
        Next
    End Sub

    <Fact>
    Public Sub CheckConnectionFailsWithTheErrorTextWhenNothingListens()
        ' The port is read before Stop, so the client aims at a port where nothing listens.
        Dim port As Integer = m_plc.Port
        m_plc.Stop()
        Dim client As New SPSClient(PlcSettings(port, 2))
        Dim messages As New List(Of String)
        AddHandler client.NewMessage, Sub(s, e) messages.Add(e.message)
        ' List.Contains compares whole entries, so the message must equal the resource text
        ' exactly.
        Assert.False(client.CheckConnection())
        Assert.Contains(SPSText("Verbindung_zur_SPS_konnte_nicht_hergestellt_werden"), messages)
    End Sub

    <Fact>
    Public Sub PolledItemShowsThePlcByteAndWriteValueLandsInThePlc()
        Dim client As New SPSClient(PlcSettings(m_plc.Port, 2))
        Assert.True(client.Connect())
        Using form As New Form
            Dim gruppe As New SPSGruppeDirekt(client)
            gruppe.Init("Test", form)
            Dim label As New Label
            Assert.NotNull(gruppe.AddItemStandard("MB0", DataValueV.Format.Byte, label))
            m_plc.SetValue("MB0", "42")
            Assert.True(WaitFor(Function() label.Text = "42"), label.Text)

            ' -300 as a 16-bit value is 0xFED4. The PLC stores it high byte first, as FE then D4,
            ' at offset 2 of DB1.
            Assert.True(gruppe.WriteValue("DB1,W2", DataValueV.Format.Int16, New Opc.Ua.DataValue(CShort(-300))))
            Assert.Equal(New Byte() {&HFE, &HD4}, m_plc.GetBytes(libnodave.daveDB, 1, 2, 2))
            Assert.Equal(CShort(-300), gruppe.ReadValue("DB1,W2", DataValueV.Format.Int16).Value)
            ' ReadManyValue returns the bytes directly, while ReadValue wraps them in a DataValue.
            ' Both read the two bytes just written.
            Assert.Equal(New Byte() {&HFE, &HD4}, gruppe.ReadManyValue("DB1,B2,2", DataValueV.Format.Bytes))
            Assert.Equal(New Byte() {&HFE, &HD4}, gruppe.ReadValue("DB1,B2,2", DataValueV.Format.Bytes).Value)

            Dim closed As Boolean = False
            ' The test waits for the Disconnect callback, so the read below runs on a closed
            ' connection and must give Nothing.
            client.Disconnect(Sub() closed = True)
            Assert.True(WaitFor(Function() closed))
            Assert.Null(gruppe.ReadValue("DB1,W2", DataValueV.Format.Int16))
        End Using
    End Sub

    <Fact>
    Public Sub OkKeepsTheSimulatedProtocolThatTheListDoesNotOffer()
        Using dlg As DialogEinstellungenSPS = PlcSettings(m_plc.Port, 2)
            ' SIMULIERT is not an entry of the protocol list, so OK must keep it rather than take
            ' the list's selection.
            dlg.p_nSPSProtokoll = DialogEinstellungenSPS.SIMULIERT
            dlg.Show()
            CType(dlg.Controls.Find("bOK", True)(0), Button).PerformClick()
            Assert.Equal(DialogEinstellungenSPS.SIMULIERT, dlg.p_nSPSProtokoll)
        End Using
    End Sub
End Class
