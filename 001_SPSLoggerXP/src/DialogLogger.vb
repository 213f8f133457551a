Imports System.ComponentModel

''' <summary>
''' Editor of the logger lines. It works on copies (Logzeile.Clone), so Abbrechen leaves the
''' caller's lines as they were; on OK m_Logs holds the edited lines.
''' </summary>
Public Class DialogLogger

    Public m_Logs As New BindingList(Of Logzeile)

    Public Sub New(ByVal logs As BindingList(Of Logzeile))
        InitializeComponent()
        For Each log As Logzeile In logs
            m_Logs.Add(CType(log.Clone(), Logzeile))
        Next
        dgvLogs.DataSource = m_Logs
    End Sub

    ''' <summary>
    ''' Chart areas and series are named by ID, so a new line takes the next ID after the highest.
    ''' </summary>
    Private Sub btHinzufuegen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btHinzufuegen.Click
        Dim nId As Integer = 1
        For Each log As Logzeile In m_Logs
            nId = Math.Max(nId, log.GetID() + 1)
        Next
        m_Logs.Add(New Logzeile(nId))
    End Sub

    Private Sub btLoeschen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btLoeschen.Click
        If dgvLogs.CurrentRow IsNot Nothing Then
            m_Logs.RemoveAt(dgvLogs.CurrentRow.Index)
        End If
    End Sub

    ''' <summary>
    ''' The colour column shows the line's colour, the trigger column its short text.
    ''' </summary>
    Private Sub dgvLogs_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles dgvLogs.CellFormatting
        If e.RowIndex < 0 OrElse e.RowIndex >= m_Logs.Count Then Return
        If e.ColumnIndex = colFarbe.Index Then
            e.CellStyle.BackColor = m_Logs(e.RowIndex).Farbe
            e.CellStyle.SelectionBackColor = m_Logs(e.RowIndex).Farbe
        ElseIf e.ColumnIndex = colTrigger.Index Then
            e.Value = m_Logs(e.RowIndex).Trigger.Kurztext()
        End If
    End Sub

    Private Sub dgvLogs_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvLogs.CellClick
        If e.RowIndex < 0 OrElse e.RowIndex >= m_Logs.Count Then Return
        Dim log As Logzeile = m_Logs(e.RowIndex)
        If e.ColumnIndex = colFarbe.Index Then
            Dim dlg As New myColorDialog With {.Color = log.Farbe}
            If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                log.Farbe = dlg.Color
                dgvLogs.InvalidateRow(e.RowIndex)
            End If
        ElseIf e.ColumnIndex = colTrigger.Index Then
            Dim dlg As New DialogTrigger(log.Trigger)
            If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                log.Trigger = dlg.m_trigger
                dgvLogs.InvalidateRow(e.RowIndex)
            End If
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        dgvLogs.EndEdit()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
