' Shows a warning text read from a file next to the executable, choosing the German or English
' file by UI culture. The dialog closes with OK or Cancel according to the button pressed.
Imports System.IO
Imports System.Globalization

Public Class DialogWarnung

    Private Sub DialogWarnung_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Infotext.Text = GetWarnungstext()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Function GetWarnungstext() As String
        Dim FileName As String = "Warnung.en.txt"
        ' Any culture name containing "de", such as "de-DE" or "de-AT", selects the German file;
        ' all others use English.
        If CultureInfo.CurrentUICulture.Name.Contains("de") Then
            FileName = "Warnung.de.txt"
        End If
        Dim FilePath = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), FileName)
        ' A missing file yields an empty text instead of an exception.
        If System.IO.File.Exists(FilePath) Then
            Return System.IO.File.ReadAllText(FilePath)
        Else
            Return ""
        End If

    End Function

End Class
