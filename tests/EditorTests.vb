Imports SPSLoggerXP

Public Class EditorTests

    <Fact>
    Public Sub BearbeitenOkTakesTheEditedLinesAndAbbrechenKeepsTheOld()
        Dim form = ShowLogger()
        Try
            form.m_Logs.Add(New Logzeile(4, "MB0", "Zaehler", "", 0))
            form.m_Logs.Add(New Logzeile(2, "MB1", "Motor", "", 0))
            CallPrivate(form, "Build")
            ' Adds a line, changes the first row's address to MB9 and deletes the second row, the
            ' one with ID 2.
            Dim edit = Sub(f As Form)
                           Dim dlg = CType(f, DialogLogger)
                           dlg.btHinzufuegen.PerformClick()
                           dlg.dgvLogs.Rows(0).Cells(dlg.colAdresse.Index).Value = "MB9"
                           dlg.dgvLogs.CurrentCell = dlg.dgvLogs.Rows(1).Cells(dlg.colAdresse.Index)
                           dlg.btLoeschen.PerformClick()
                       End Sub
            ' Cancel discards all of those edits.
            Answering(DialogResult.Cancel, Sub() form.EditToolStripMenuItem.PerformClick(), edit)
            Assert.Equal({"4 MB0", "2 MB1"}, form.m_Logs.Select(Function(l) l.GetID() & " " & l.Adresse))

            Answering(DialogResult.OK, Sub() form.EditToolStripMenuItem.PerformClick(), edit)
            ' After OK, the added line gets ID 5 next to the remaining ID 4 and has an empty
            ' address. The chart areas are named after the IDs, and a save is now needed.
            Assert.Equal({"4 MB9", "5 "}, form.m_Logs.Select(Function(l) l.GetID() & " " & l.Adresse))
            Assert.Equal({"bezWert4", "bezWert5"}, form.Chart1.ChartAreas.Select(Function(a) a.Name))
            Assert.True(CBool(PrivateField(form, "m_bSaveNeed")))
        Finally
            CloseLogger(form)
        End Try
    End Sub
End Class
