Imports System.Deployment.Application

Namespace My
    ' Für MyApplication sind die folgenden Ereignisse verfügbar:
    '
    ' Startup: Wird beim Starten der Anwendung noch vor dem Erstellen des Startformulars ausgelöst.
    ' Shutdown: Wird nach dem Schließen aller Anwendungsformulare ausgelöst. Dieses Ereignis tritt nicht auf, wenn die Anwendung abnorm beendet wird.
    ' UnhandledException: Wird ausgelöst, wenn in der Anwendung eine Ausnahme auftritt.
    ' StartupNextInstance: Tritt beim Starten einer Einzelinstanzanwendung auf, wenn die Anwendung bereits aktiv ist.
    ' NetworkAvailabilityChanged: Wird bei der Herstellung bzw. beim Trennen der Netzwerkverbindung ausgelöst.
    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Dim f As FormLogger = New FormLogger
            If My.Application.CommandLineArgs.Count > 0 Then
                Dim ConfigFilePath As String = My.Application.CommandLineArgs(0)
                f.m_ConfigFileName = ConfigFilePath
            End If
            ' Runs after the command-line check, so a file from ClickOnce activation replaces
            ' argument 0 when it passes the checks below.
            If ApplicationDeployment.IsNetworkDeployed Then
                Try
                    ' Throws when there is no activation data; the empty Catch then keeps any
                    ' command-line file.
                    Dim UriPath As String = AppDomain.CurrentDomain.SetupInformation.ActivationArguments.ActivationData(0)
                    Dim u As Uri = New Uri(UriPath)
                    ' Unescaping turns "My%20Log.spslogxml" into "My Log.spslogxml" before slashes
                    ' become backslashes.
                    Dim uStr As String = Uri.UnescapeDataString(u.AbsolutePath)
                    uStr = uStr.Replace("/", "\")
                    If IO.File.Exists(uStr) And uStr.Contains(".spslogxml") Then
                        f.m_ConfigFileName = uStr
                    End If
                Catch ex As Exception

                End Try
            End If
            ' Makes this configured instance the window that opens.
            My.Application.MainForm = f
        End Sub
    End Class

End Namespace
