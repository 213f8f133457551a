Imports SPSLoggerXP

Public Class MessageListTests

    <Fact>
    Public Sub DebugLinesShowOnlyWhileCheckedAndTheListIsCopiedAndCleared()
        Dim form = ShowLogger()
        Try
            ' Clearing first removes the startup message, so the list holds only what this test
            ' adds.
            form.AllesLöschenToolStripMenuItem.PerformClick()
            ' Each click on the debug item toggles it, so of the debug lines only sichtbar is
            ' shown.
            form.AddDebug("verborgen")
            form.DebugAusgabeEinschaltenToolStripMenuItem.PerformClick()
            form.AddDebug("sichtbar")
            form.AddMessage("Meldung")
            form.DebugAusgabeEinschaltenToolStripMenuItem.PerformClick()
            form.AddDebug("wieder verborgen")
            Dim items = form.ListView1.Items.Cast(Of ListViewItem).ToList()
            Assert.Equal({"sichtbar", "Meldung"}, items.Select(Function(i) i.SubItems(1).Text))

            form.InZwischenablageKopierenToolStripMenuItem.PerformClick()
            ' The copy has one line per item (time, tab, text, then CR LF) in list order.
            Assert.Equal(String.Concat(items.Select(Function(i) i.Text & vbTab & i.SubItems(1).Text & vbCrLf)), Clipboard.GetText())
            Assert.True(Date.TryParse(items(0).Text, Nothing))

            form.AllesLöschenToolStripMenuItem.PerformClick()
            Assert.Empty(form.ListView1.Items)
        Finally
            CloseLogger(form)
        End Try
    End Sub
End Class
