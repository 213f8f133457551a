Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading.Tasks
Imports SPSLoggerXP

Public Class ServerTests

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the system pick a free loopback port. The listener is stopped again, so the
        ' server can bind the number it reported.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    ''' <summary>
    ''' Sends one request and reads the answer up to the given end (Nothing: one read); returns
    ''' Nothing when the server closed the connection. The window's messages are pumped meanwhile,
    ''' as the server threads write into its message list.
    ''' </summary>
    Private Shared Function Ask(ByVal stream As NetworkStream, ByVal request As String, ByVal answerEnd As String) As String
        Dim data = Encoding.UTF8.GetBytes(request)
        stream.Write(data, 0, data.Length)
        ' Read blocks, so it runs on a pool task while this thread waits for IsCompleted.
        Dim reading = Task.Run(Function()
                                   Dim answer As New StringBuilder
                                   Dim buffer(4095) As Byte
                                   Do
                                       Dim n As Integer = stream.Read(buffer, 0, buffer.Length)
                                       ' Read returns 0 only when the other side has closed, which
                                       ' gives Nothing.
                                       If n = 0 Then Return Nothing
                                       answer.Append(Encoding.UTF8.GetString(buffer, 0, n))
                                   Loop Until answerEnd Is Nothing OrElse answer.ToString().Contains(answerEnd)
                                   Return answer.ToString()
                               End Function)
        Assert.True(WaitFor(Function() reading.IsCompleted))
        ' The task has completed, so Result does not block. If the read faulted, it throws an
        ' AggregateException.
        Return reading.Result
    End Function

    Private Shared Function StartServer(ByVal form As FormLogger) As Integer
        ' The free port is stored before StartServer. The port read back is the one the server is
        ' asked to use.
        form.GetParameter().ServerPort = FreePort()
        Assert.True(CBool(CallPrivate(form, "StartServer")))
        Return form.GetParameter().ServerPort
    End Function

    <Fact>
    Public Sub GetItemsAnswersTheShownLinesAndSwitchingOffClosesThePort()
        Dim form = ShowLogger()
        Try
            form.m_Logs.Add(New Logzeile(1, "MB0", "Zaehler", "Takt", 0))
            ' The inactive MB1 line must not appear. The one NowItem is MB0 with symbol Zaehler
            ' and value "0", as the logger is offline.
            form.m_Logs.Add(New Logzeile(2, "MB1", "Aus", "", 0) With {.Aktiv = False})
            CallPrivate(form, "Build")
            Dim port As Integer = StartServer(form)
            Using client As New TcpClient("127.0.0.1", port)
                Dim answer = Xml.Linq.XElement.Parse(Ask(client.GetStream(), ServerThread.GET_ITEMS, "</spslogm>"))
                Assert.Equal(form.GetParameter().Firma, answer.<General>.<Firma>.Value)
                Assert.Equal("false", answer.<Now>.@online)
                Assert.Equal({"MB0|Zaehler|0"}, answer.<Now>.<NowItem>.Select(Function(i) i.@adresse & "|" & i.@symbol & "|" & i.@wert))
                ' The server answers QUIT by closing the connection, so Ask returns Nothing.
                Assert.Null(Ask(client.GetStream(), ServerThread.QUIT, Nothing))
            End Using
            CallPrivate(form, "StoppServer")
            Assert.True(WaitFor(Function() PrivateField(form, "m_Server") Is Nothing))
            ' After StoppServer has cleared m_Server, a connect to the old port must be refused
            ' with a SocketException.
            Assert.Throws(Of SocketException)(Sub() Call New TcpClient("127.0.0.1", port).Close())
        Finally
            ' StoppServer runs again in Finally. It must also work when the server is already
            ' stopped.
            CallPrivate(form, "StoppServer")
            CloseLogger(form)
        End Try
    End Sub

    <Fact>
    Public Sub ANewPortInTheServerSettingsMovesTheRunningServer()
        Dim form = ShowLogger()
        Try
            form.GetParameter().ServerEnable = True
            StartServer(form)
            Dim port As Integer = FreePort()
            ' The dialog is confirmed with OK after its port field is set to a second free port.
            Answering(DialogResult.OK, Sub() form.EinstellungenServerToolStripMenuItem.PerformClick(),
                      Sub(dlg)
                          CType(dlg.Controls.Find("nudPort", True)(0), NumericUpDown).Value = port
                          CType(dlg.Controls.Find("OK_Button", True)(0), Button).PerformClick()
                      End Sub)
            ' The running listener must be replaced by one bound to the new port. The connect
            ' below proves it accepts.
            Assert.True(WaitFor(Function()
                                    Dim server = CType(PrivateField(form, "m_Server"), TcpListener)
                                    Return server IsNot Nothing AndAlso CType(server.LocalEndpoint, IPEndPoint).Port = port
                                End Function))
            Call New TcpClient("127.0.0.1", port).Close()
        Finally
            CallPrivate(form, "StoppServer")
            CloseLogger(form)
        End Try
    End Sub

    <Fact>
    Public Sub MoreThanTenUnknownRequestsInARowEndTheClient()
        Dim form = ShowLogger()
        Try
            Using client As New TcpClient("127.0.0.1", StartServer(form))
                ' Each of ten unknown requests gets an answer starting with NOT_DEFINED. The
                ' eleventh request in a row ends the connection.
                For i As Integer = 1 To 10
                    Assert.StartsWith(ServerThread.NOT_DEFINED, Ask(client.GetStream(), "<WAS>", Nothing))
                Next
                Assert.Null(Ask(client.GetStream(), "<WAS>", Nothing))
            End Using
        Finally
            CallPrivate(form, "StoppServer")
            CloseLogger(form)
        End Try
    End Sub
End Class
