Imports SPSLoggerXP

Public Class DatabaseTests

    ''' <summary>
    ''' The 123 ms part lets the comparisons check that milliseconds survive storage and export.
    ''' </summary>
    Private ReadOnly t0 As New Date(2026, 12, 1, 10, 0, 0, 123)

    <Fact>
    Public Sub ExportThenImportGivesBackTheSameRows()
        ClearRows()
        ' Rows 7 ms apart and one without a value check that both precision and NULL come back
        ' from the XML file.
        AddRows(Row("DB1.DBW0", t0, 1.5F), Row("DB1.DBW0", t0.AddMilliseconds(7), Nothing), Row("M4.7", t0.AddSeconds(1), -2.25F))
        Dim before = Rows()
        Dim file As String = TempFile("export-", ".xml")
        Dim form = ShowLogger()
        Try
            ' Export, then empty the table, then import: the rows compared after the Finally block
            ' can only have come from the file.
            Assert.True(CBool(CallPrivate(form, "SerializeXML_DB", file, 1)))
            Assert.True(CBool(CallPrivate(form, "DBDeleteAll")))
            Assert.Empty(Rows())
            Assert.True(CBool(CallPrivate(form, "DeserializeXML_DB", file, 1, 0)))

            ' Without a saved configuration the export still offers its save dialog.
            Assert.Single(Answering(DialogResult.Cancel, Sub() CallPrivate(form, "ExportDB")))
        Finally
            CloseLogger(form)
            IO.File.Delete(file)
        End Try
        Dim after = Rows()
        ' Rows compare as text made of the address, the round-trip date with milliseconds, and the
        ' value or NULL, so order and precision both count.
        Dim text = Function(r As T_Logger) r.Adresse & "|" & r.Datum.ToString("o") & "|" & If(r.Wert.HasValue, r.Wert.Value.ToString(), "NULL")
        Assert.Equal(before.Select(text), after.Select(text))
    End Sub

    <Fact>
    Public Sub DatenLoeschenAsksThenEmptiesTheTable()
        ClearRows()
        AddRows(Row("DB1.DBW0", t0, 1), Row("DB1.DBW0", t0.AddSeconds(1), 2))
        Dim form = ShowLogger()
        Try
            ' No leaves both rows. Only the Yes answer deletes, and the one window it shows
            ' carries the Loeschen resource as its title.
            Answering(DialogResult.No, Sub() CallPrivate(form, "DeleteDB"))
            Assert.Equal(2, Rows().Count)
            Dim titles = Answering(DialogResult.Yes, Sub() CallPrivate(form, "DeleteDB"))
            Assert.Equal({SPSLoggerXP.My.Resources.Loeschen}, titles)
            Assert.Empty(Rows())
        Finally
            CloseLogger(form)
        End Try
    End Sub

    <Fact>
    Public Sub ALineWritesItsValueAndEndAndLoadsThemBack()
        ClearRows()
        Dim chart As New DataVisualization.Charting.Chart With {.Size = New Size(600, 300)}
        Dim line As New Logzeile(1, "DB1.DBW0", "Wert", "", 0)
        line.Create(chart, 20, True)
        ' Nothing has been read yet, so the stored value is 0. ValueEndInDB then adds a row with
        ' no value, marking where the line stops.
        line.ValueInDB(t0)
        line.ValueEndInDB(t0.AddSeconds(1))
        Dim stored = Rows()
        Assert.Equal(2, stored.Count)
        Assert.Equal(0.0F, stored(0).Wert)
        Assert.Equal(t0.AddSeconds(1), stored(1).Datum)
        Assert.False(stored(1).Wert.HasValue)

        line.LoadFromDB(t0.AddSeconds(-5), t0.AddSeconds(5))
        Dim points = chart.Series(0).Points
        ' The row values between the edge points: 1 ms before the range (nothing stored yet) and
        ' 1 ms after it (the end row has no value).
        Assert.Equal(4, points.Count)
        ' Point 1 is the first stored row, at t0 with value 0.
        Assert.Equal(t0.ToOADate(), points(1).XValue, 6)
        Assert.Equal(0.0, points(1).YValues(0))
    End Sub

    <Fact>
    Public Sub PartialDeletionKeepsTheNullRows()
        ClearRows()
        AddRows(Row("DB1.DBW0", t0, 1), Row("DB1.DBW0", t0.AddSeconds(1), Nothing), Row("DB1.DBW0", t0.AddSeconds(2), 3), Row("DB1.DBW0", t0.AddSeconds(3), 4))
        Dim form = ShowLogger()
        Try
            ' Of the rows at 0, 1, 2 and 3 s, the valued ones at 0 and 2 s go. The NULL row at 1 s
            ' stays, and so does the row at exactly the end time.
            Assert.True(CBool(CallPrivate(form, "DBDeletePartWithoutNull", t0, t0.AddSeconds(3))))
        Finally
            CloseLogger(form)
        End Try
        Assert.Equal({t0.AddSeconds(1), t0.AddSeconds(3)}, Rows().Select(Function(r) r.Datum))

        ' Logzeile's own deletion touches only its address.
        AddRows(Row("DB1.DBW0", t0.AddSeconds(4), 5), Row("M0.0", t0.AddSeconds(4), 1))
        Dim line As New Logzeile(1, "DB1.DBW0", "Wert", "", 0)
        ' Deletes the DB1.DBW0 row at 4 s but leaves the M0.0 row and the NULL row.
        Assert.True(CBool(CallPrivate(line, "DBDeletePartWithoutNull", t0, t0.AddSeconds(5))))
        Assert.Equal({"DB1.DBW0|" & t0.AddSeconds(1).ToString("o"), "M0.0|" & t0.AddSeconds(4).ToString("o")},
                     Rows().Select(Function(r) r.Adresse & "|" & r.Datum.ToString("o")))
    End Sub

    <Fact>
    Public Sub AnfangAndEndeLandOnTheFirstAndLastStoredDate()
        ClearRows()
        AddRows(Row("DB1.DBW0", t0, 1), Row("DB1.DBW0", t0.AddMinutes(30), 2), Row("DB1.DBW0", t0.AddHours(2), 3))
        Dim form = ShowLogger()
        Try
            ' Build runs first so the buttons act on the loaded rows. Ende lands 100 ms before the
            ' last row at 2 h.
            CallPrivate(form, "Build")
            form.btAnfang.PerformClick()
            Assert.Equal(t0, CDate(PrivateField(form, "m_dteMinView")))
            form.btEnde.PerformClick()
            Assert.Equal(t0.AddHours(2).AddMilliseconds(-100), CDate(PrivateField(form, "m_dteMaxView")))
        Finally
            CloseLogger(form)
        End Try
    End Sub
End Class
