Imports SPSLoggerXP

Public Class RecordingTests
    Implements IDisposable

    Private ReadOnly m_plc As New Simulator.PlcServer(0, 0, 2)

    Public Sub New()
        m_plc.Start()
        ' Emptied per test, so Rows() only holds rows written by this test.
        ClearRows()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_plc.Stop()
    End Sub

    ''' <summary>
    ''' The main window with the stand-in PLC's settings and one line on MB0.
    ''' </summary>
    Private Function ShowLoggerForPlc(Optional ByVal reconnect As Boolean = False, Optional ByVal livebit As Boolean = False) As FormLogger
        Dim form = ShowLogger()
        With form.GetParameter()
            ' ISO-TCP to loopback on the simulator's port, rack 0 slot 2. Polling every 20 ms with
            ' a 2000 ms timeout. The livebit address matters only when livebit is True.
            .PLC_Protocol = libnodave.daveProtoISOTCP : .PLC_IPAdresse = "127.0.0.1" : .PLC_Port = m_plc.Port
            .PLC_Rack = 0 : .PLC_Slot = 2 : .PLC_Intervall = 20 : .Reconnect = reconnect
            .LivebitOn = livebit : .LivebitAdress = "M4.7" : .PLC_Timeout = 2000
        End With
        ' The parameters must be set before KonfigurationVerteilen passes them on. The line must
        ' be added before Build.
        CallPrivate(form, "KonfigurationVerteilen")
        form.m_Logs.Add(New Logzeile(1, "MB0", "Zaehler", "", 0) With {.Format = DataValueV.Format.Byte})
        CallPrivate(form, "Build")
        Return form
    End Function

    <Fact>
    Public Sub StartRecordsTheValuesSetInThePlc()
        Dim form = ShowLoggerForPlc()
        Dim temperatur As New Logzeile(2, "MD4", "Temperatur", "", 0) With {.Format = DataValueV.Format.Single, .Kommastelle = 1}
        form.m_Logs.Add(temperatur)
        ' Build is called again so the added MD4 line takes part in the recording.
        CallPrivate(form, "Build")
        Try
            form.btStart.PerformClick()
            Assert.True(CBool(PrivateField(form, "m_bAufzeichnen")))
            m_plc.SetValue("MB0", 42)
            ' Rows keep values as Single?, so the byte 42 is recorded as 42.0F.
            Assert.True(WaitFor(Function() Rows().Any(Function(r) r.Adresse = "MB0" AndAlso r.Wert.Equals(42.0F))))
            ' A float line with decimal places draws the value that it records.
            m_plc.SetValue("MD4", "23.5")
            Assert.True(WaitFor(Function() Rows().Any(Function(r) r.Adresse = "MD4" AndAlso r.Wert.Equals(23.5F))))
            Assert.True(WaitFor(Function() CType(PrivateField(temperatur, "m_Serie1"), DataVisualization.Charting.Series).Points.Any(Function(p) p.YValues(0) = 23.5)))
            form.btStopp.PerformClick()
            Assert.False(CBool(PrivateField(form, "m_bAufzeichnen")))
            ' After Stopp, the last row must carry no value.
            Assert.False(Rows().Last().Wert.HasValue)
        Finally
            ' Runs even after a failed assert. It switches the plant off and closes the window, so
            ' the simulator is left without a connection.
            form.VisMaster.AnlageEinAus(False)
            CloseLogger(form)
        End Try
    End Sub

    Private Shared Function Messages(ByVal form As FormLogger) As String
        ' Column 1 holds the message text; column 0 is not used here.
        Return String.Join(vbLf, form.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text))
    End Function

    <Fact>
    Public Sub AnInterruptionIsReportedAndReconnectRecordsOn()
        Dim form = ShowLoggerForPlc(reconnect:=True)
        Try
            form.btStart.PerformClick()
            m_plc.Stop()
            Assert.True(WaitFor(Function() Messages(form).Contains(SPSLoggerXP.My.Resources.Verbindung_unterbrochen)))
            ' After the interruption, recording stops, the plant is off, and m_bVerbindungAbbauen
            ' is cleared before a reconnect is tried.
            Assert.True(WaitFor(Function() Not CBool(PrivateField(form, "m_bAufzeichnen"))))
            Assert.False(form.VisMaster.IsAnlageEin())
            Assert.True(WaitFor(Function() Not CBool(PrivateField(form.VisMaster, "m_bVerbindungAbbauen"))))

            ' The PLC is back; the reconnect timer's tick (after its 20 s) connects again.
            m_plc.Start()
            ' The timer is only checked for being enabled. Its handler is then called directly
            ' with the arguments of a Tick, instead of waiting for it.
            Assert.True(CType(PrivateField(form.VisMaster, "_TimerNeustart"), Timer).Enabled)
            CallPrivate(form.VisMaster, "Reconnect", Nothing, EventArgs.Empty)
            Assert.True(form.VisMaster.IsAnlageEin())
            Assert.True(CBool(PrivateField(form, "m_bAufzeichnen")))
            m_plc.SetValue("MB0", 7)
            ' Value 7 proves that rows are recorded again after the reconnect.
            Assert.True(WaitFor(Function() Rows().Any(Function(r) r.Wert.Equals(7.0F))))
        Finally
            form.VisMaster.AnlageEinAus(False)
            CloseLogger(form)
        End Try
    End Sub

    <Fact>
    Public Sub ATriggerWindowKeepsItsRowsAndDeletesThoseBeforeIt()
        Dim form = ShowLoggerForPlc()
        Try
            With form.m_Logs(0).Trigger
                ' The window opens when MB0 is above 10 and closes when it is below 5.
                .EinAktiv = True : .EinVergleich = Trigger.Vergleich.Groesser : .EinVergleichswert = 10
                .AusAktiv = True : .AusVergleich = Trigger.Vergleich.Kleiner : .AusVergleichswert = 5
            End With
            form.btStartTrigger.PerformClick()
            Assert.True(CBool(PrivateField(form, "m_bTriggerAngewaehlt")))
            ' 3 is outside any window. 20 opens one. 15 keeps it open, being neither below 5 nor a
            ' new start. 2 closes it. Each value is first awaited as a row, including 3, which is
            ' deleted later.
            For Each value As Integer In {3, 20, 15, 2}
                m_plc.SetValue("MB0", value)
                Assert.True(WaitFor(Function() Rows().Any(Function(r) r.Wert.Equals(CSng(value)))))
                If value = 3 Then Assert.False(CBool(PrivateField(form, "m_bTriggerAktiv")))
                If value = 15 Then Assert.True(CBool(PrivateField(form, "m_bTriggerAktiv")))
            Next
            Assert.False(CBool(PrivateField(form, "m_bTriggerAktiv")))
            form.btStopp.PerformClick()
            Assert.False(CBool(PrivateField(form, "m_bTriggerAngewaehlt")))
        Finally
            form.VisMaster.AnlageEinAus(False)
            CloseLogger(form)
        End Try
        Dim values = Rows().Select(Function(r) r.Wert).ToList()
        ' 3 was recorded before the window and must be gone, while 20, the window's start, stays.
        Assert.DoesNotContain(CType(3.0F, Single?), values)
        Assert.Contains(CType(20.0F, Single?), values)
        ' 15 also meets the start condition inside the open window: it is recorded once and does
        ' not open the window anew (which would copy it to a new window start).
        Assert.Single(values.Where(Function(v) v.Equals(15.0F)))
        ' A row without a value remains, as after Stopp in the first test.
        Assert.Contains(Nothing, values)
    End Sub

    <Fact>
    Public Sub TheLivebitShowsOnTheStatusStripAndItsSilenceEndsTheConnection()
        Dim form = ShowLoggerForPlc(livebit:=True)
        Try
            ' Switches the connection on without recording.
            form.VisMaster.ButtonEinAus.PerformClick()
            Assert.True(form.VisMaster.IsAnlageEin())
            m_plc.SetValue("M4.7", 1)
            ' The button shows the livebit. Once M4.7 reads 1, its text is no longer "0".
            Assert.True(WaitFor(Function() form.VisMaster.btLivebit.Text <> "0"))
            ' No further change within the timeout (2000 ms at 20 ms per poll): interrupted.
            Assert.True(WaitFor(Function() Messages(form).Contains(SPSLoggerXP.My.Resources.Verbindung_unterbrochen_Kein_Lebensbit_empfangen)))
            Assert.True(WaitFor(Function() Not form.VisMaster.IsAnlageEin()))
        Finally
            form.VisMaster.AnlageEinAus(False)
            CloseLogger(form)
        End Try
    End Sub
End Class
