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
