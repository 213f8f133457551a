''' <summary>
''' Modal dialog for entering a DB number and an offset. The caller sets nDB and nOffset before
''' showing it. Load copies them into the spinners, and OK writes the edited values back with
''' DialogResult.OK. Cancel leaves both properties as they were passed in.
''' </summary>
Public Class DialogDBOffset

    ''' <summary>
    ''' Assigning Nothing gives the defaults 0 and 0.0.
    ''' </summary>
    Public Property nDB As Integer = Nothing
    Public Property nOffset As Double = Nothing

    Private Sub DialogDBOffset_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' nDB and nOffset must lie within the controls' 0 to 1000000 range, or this assignment throws.
        nudDB.Value = nDB
        nudOffset.Value = nOffset
    End Sub

    Private Sub DialogDBOffset_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Selecting the whole text lets the first keystroke replace the DB number.
        nudDB.Focus()
        nudDB.Select(0, nudDB.Text.Length)
    End Sub

    Private Sub nudOffset_ValueChanged(sender As Object, e As EventArgs) Handles nudOffset.ValueChanged
        ' Example: 12.8 has fraction 0.8 > 0.7, so it becomes 13, while 12.7 stays. Setting Value
        ' raises this event again, but the new whole number stops the loop.
        Dim nByte As Decimal = Math.Truncate(nudOffset.Value)
        If (nudOffset.Value - nByte) > 0.7 Then
            nudOffset.Value = nByte + 1
        End If
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        nDB = nudDB.Value
        nOffset = nudOffset.Value
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub nudOffset_KeyPress(sender As Object, e As KeyPressEventArgs) Handles nudOffset.KeyPress
        ' Maps "." to the culture's separator, so a dot still works where the separator is a
        ' comma.
        If e.KeyChar = "."c Then
            Dim strSeparator = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            e.KeyChar = CChar(strSeparator)
        End If
    End Sub

End Class
