' Language-choice dialog: on load it reduces the current UI culture to "de" or "en" and checks the
' matching radio button; on OK it compares the selection with that running language, and a
' differing choice is stored in the Sprache setting after a restart notice. Cancel closes without
' changing the setting.
Imports System.Globalization

Public Class DialogSpracheWaehlen

    Dim m_strCultureUI As String

    Private Const DEUTSCH As String = "de"
    Private Const ENGLISH As String = "en"

    Private Sub DialogSpracheWaehlen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_strCultureUI = CultureInfo.CurrentUICulture.Name
        ' Contains matches any culture name containing "de", so "de-AT" becomes "de", while any
        ' other culture, such as "fr-FR", falls back to English.
        If m_strCultureUI.Contains(DEUTSCH) Then
            m_strCultureUI = DEUTSCH
            RadioButton_DE.Checked = True
        Else
            m_strCultureUI = ENGLISH
            RadioButton_EN.Checked = True
        End If

    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' A choice that differs from the running UI language is saved and needs a restart.
        If RadioButton_DE.Checked And Not m_strCultureUI.Equals(DEUTSCH) Then
            MsgBox(My.Resources.Sprache_Neustart_Noetig)
            My.Settings.Sprache = DEUTSCH
        ElseIf RadioButton_EN.Checked And Not m_strCultureUI.Equals(ENGLISH) Then
            MsgBox(My.Resources.Sprache_Neustart_Noetig)
            My.Settings.Sprache = ENGLISH
        ElseIf Not String.IsNullOrWhiteSpace(My.Settings.Sprache) Then
            ' The running language was chosen again: a different choice stored before is undone.
            My.Settings.Sprache = m_strCultureUI
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
