Imports System.Globalization
Imports System.Threading
Imports SPSLoggerXP

Public Class LanguageTests

    <Fact>
    Public Sub EnglishOrGermanChosenGivesThatLanguageAtTheNextStart()
        ' The UI culture is saved because the form applies the Sprache setting to it. Finally
        ' restores the culture and clears the setting.
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentUICulture
        SPSLoggerXP.My.Settings.Sprache = "en"
        Dim form As FormLogger = Nothing
        Try
            form = ShowLogger()
            Assert.Equal("File", form.ToolStripMenuItem1.Text)
            Assert.Equal("Application started", form.ListView1.Items(0).SubItems(1).Text)
            Assert.Equal("ISO over TCP", SPSText("ISO_ueber_TCP"))
            SPSLoggerXP.My.Settings.Sprache = "de"
            ' A new form built after the setting changed stands for the next start and shows
            ' German.
            Using german As New FormLogger
                Assert.Equal("Datei", german.ToolStripMenuItem1.Text)
            End Using
        Finally
            SPSLoggerXP.My.Settings.Sprache = ""
            Thread.CurrentThread.CurrentUICulture = culture
            If form IsNot Nothing Then CloseLogger(form)
        End Try
    End Sub
End Class
