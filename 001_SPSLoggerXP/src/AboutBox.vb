' Fills the About window from the assembly's metadata when the form loads, and closes it on OK.
' The caption uses the assembly title, or the assembly name if there is no title. The description
' box shows the text of Version.txt from the executable's folder.
Imports System
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public NotInheritable Class AboutBox

    Private Sub AboutBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Titel festlegen.
        Dim ApplicationTitle As String
        ' An empty title falls back to the assembly name, with everything after its last dot
        ' removed by GetFileNameWithoutExtension.
        If My.Application.Info.Title <> "" Then
            ApplicationTitle = My.Application.Info.Title
        Else
            ApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        ' Alle Text in das About Fenster eintragen
        Me.Text = String.Format("Info {0}", ApplicationTitle)
        Me.LabelProductName.Text = My.Application.Info.ProductName
        Me.LabelVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.LabelCompanyName.Text = My.Application.Info.CompanyName
        Me.TextBoxDescription.Text = GetVersionshinweise()
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' A missing Version.txt gives an empty string, so the description box stays blank instead of
    ''' throwing.
    ''' </summary>
    Private Function GetVersionshinweise() As String
        ' Versionshinweise aus der Datei Version.txt auslesen und zurück geben
        Dim strVHinweise As String
        ' The path is built from the executable's folder, not the working directory, so it works
        ' however the program was started.
        Dim fileName = Path.Combine(
                Path.GetDirectoryName(Application.ExecutablePath), "Version.txt")
        If File.Exists(fileName) Then
            strVHinweise = File.ReadAllText(fileName)
        Else
            strVHinweise = ""
        End If
        Return strVHinweise
    End Function

End Class
