Imports SPSLoggerXP

Public Class StartTests

    ''' <summary>
    ''' Serializes every line under one parent, so two windows' lines can be compared as a single
    ''' text.
    ''' </summary>
    Private Shared Function LinesXml(ByVal form As FormLogger) As String
        Dim parent As New Xml.Linq.XElement("Lines")
        For Each line As Logzeile In form.m_Logs
            line.SerializeXML(parent)
        Next
        Return parent.ToString()
    End Function

    <Fact>
    Public Sub TheFileGivenAtTheStartLoadsEveryValueAndLine()
        Dim file As String = TempFile("start-", ".spslogxml")
        ' Keys are property names of the parameter object. CallByName sets each one by name here
        ' and reads it back by name after loading.
        Dim values As New Dictionary(Of String, Object) From {
            {"Firma", "Musterfirma"}, {"Key", "abc"}, {"PLC_Protocol", -1}, {"PLC_IPAdresse", "127.0.0.2"}, {"PLC_Port", 1102},
            {"PLC_MpiPC", 1}, {"PLC_MpiPLC", 3}, {"PLC_MpiSpeed", 2}, {"PLC_Rack", 1}, {"PLC_Slot", 3}, {"PLC_Timeout", 4000},
            {"PLC_Intervall", 250}, {"OPCServerPC", "opc.tcp://localhost:4999"}, {"OPCConnection", "S7:[Andere]"}, {"OPCNamespace", "S7X:"},
            {"LivebitOn", True}, {"LivebitAdress", "M1.0"}, {"Reconnect", True}, {"ConnectOnOpen", True}, {"DBConnectionString", "cs"},
            {"DBDataSource", "ds"}, {"RestoreWindows", False}, {"FixWindows", True}, {"WindowsMax", True}, {"WindowsWidth", 800},
            {"WindowsHeight", 600}, {"ServerPort", 9988}}

        Dim first = ShowLogger()
        Try
            For Each kv In values
                CallByName(first.GetParameter(), kv.Key, CallType.Let, kv.Value)
            Next
            ' The parameters are distributed before the lines are built and the file is saved.
            CallPrivate(first, "KonfigurationVerteilen")
            Dim line As New Logzeile(3, "DB1.DBW2", "Druck", "Kessel", 0) With {.Format = DataValueV.Format.Int16, .Kommastelle = 1, .Minimum = -5, .Maximum = 50,
                                                                            .Hoehe = 60, .Intervall = 10, .Farbe = Color.Red}
            With line.Trigger
                .EinAktiv = True : .EinVergleich = Trigger.Vergleich.Groesser : .EinVergleichswert = 10.5F : .EinVorlauf = 2
                .AusAktiv = True : .AusVergleich = Trigger.Vergleich.Kleiner : .AusVergleichswert = 5 : .AusNachlauf = 3
            End With
            first.m_Logs.Add(line)
            first.m_Logs.Add(New Logzeile(7, "M4.0", "Motor", "", 0) With {.Aktiv = False})
            CallPrivate(first, "Build")
            SetPrivateField(first, "m_bSaveNeed", True)
            ' Saving to the file must report success; the False argument is passed as it stands.
            Assert.True(CBool(CallPrivate(first, "KonfigurationSpeichern", file, False)))

            ' A second window opened with the file as its start argument. Its title is the file
            ' path followed by " - SPSLoggerXP".
            Dim form = ShowLogger(file)
            Try
                Assert.Equal(file & " - SPSLoggerXP", form.Text)
                For Each kv In values
                    Assert.Equal(kv.Value, CallByName(form.GetParameter(), kv.Key, CallType.Get))
                Next
                ' Equal line XML shows that every line setting survived, including the trigger.
                ' The count shows the inactive line was loaded too.
                Assert.Equal(LinesXml(first), LinesXml(form))
                Assert.Equal(2, form.m_Logs.Count)
            Finally
                CloseLogger(form)
            End Try

            ' A file without fileversion, as older ones are, loads as well.
            Dim doc = Xml.Linq.XDocument.Load(file)
            doc.Root.Attribute("fileversion").Remove()
            doc.Save(file)
            Dim parameter As New EinstellungParameter
            ' No dialog title is collected, so the older file loads without showing a message, and
            ' the values are still read.
            Assert.Empty(Answering(DialogResult.OK, Sub() Assert.True(parameter.DeserializeXML(file, 1, 0))))
            Assert.Equal("Musterfirma", parameter.Firma)
        Finally
            CloseLogger(first)
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub ClosingWithChangesAsksToSaveAndCancelKeepsTheWindow()
        Dim form = ShowLogger()
        Try
            SetPrivateField(form, "m_bSaveNeed", True)
            ' Answering returns the titles of the dialogs shown. Exactly one, the save question,
            ' must appear, and Cancel must leave the window open.
            Dim titles = Answering(DialogResult.Cancel, Sub() form.Close())
            Assert.Equal({SPSLoggerXP.My.Resources.Speichern}, titles)
            Assert.False(form.IsDisposed)
            Assert.True(form.Visible)
        Finally
            CloseLogger(form)
        End Try
    End Sub

    <Fact>
    Public Sub RecentFilesAreNewestFirstAndAtMostEleven()
        Dim form = ShowLogger()
        Try
            ' After 13 adds, the list is datei13 down to datei3, which is 11 entries.
            For i As Integer = 1 To 13
                CallPrivate(form, "RecentFileAdd", "datei" & i & ".spslogxml")
            Next
            ' Adding datei5 again moves it to the front instead of adding a duplicate. datei3
            ' stays last and the count stays 11.
            CallPrivate(form, "RecentFileAdd", "datei5.spslogxml")
            Dim files = SPSLoggerXP.My.Settings.RecentFiles.Cast(Of String).ToList()
            Assert.Equal(11, files.Count)
            Assert.Equal({"datei5.spslogxml", "datei13.spslogxml", "datei12.spslogxml"}, files.Take(3))
            Assert.Equal("datei3.spslogxml", files.Last())
            Assert.Single(files.Where(Function(f) f = "datei5.spslogxml"))
        Finally
            CloseLogger(form)
        End Try
    End Sub

    <Fact>
    Public Sub UpdatesPruefenSaysThatNoUpdateIsPossible()
        Dim form = ShowLogger()
        Try
            ' The update check shows one message, titled with the Fehler_Update resource.
            Dim titles = Answering(DialogResult.OK, Sub() form.UpdatesPruefenToolStripMenuItem.PerformClick())
            Assert.Equal({SPSLoggerXP.My.Resources.Fehler_Update}, titles)
        Finally
            CloseLogger(form)
        End Try
    End Sub
End Class
