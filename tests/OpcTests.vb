Imports OPCVerbindung

Public Class OpcTests
    Implements IDisposable

    Private ReadOnly m_server As New Simulator.OpcServer(0)
    Private ReadOnly m_client As New OPCUAClient()
    Private ReadOnly m_messages As New List(Of String)

    Public Sub New()
        m_server.Start()
        AddHandler m_client.NewMessage, Sub(s, e) m_messages.Add(e.message)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_client.Disconnect()
        m_server.Stop()
    End Sub

    Private Function Url() As String
        Return "opc.tcp://localhost:" & m_server.Port
    End Function

    <Fact>
    Public Sub ConnectFindsTheNamespaceIndexAndReportsAMissingOne()
        Assert.True(m_client.Connect(Url()))
        Assert.False(m_client.SetNamespace("Unbekannt:"))
        Assert.Contains(m_messages, Function(m) m.Contains("Unbekannt:"))
        Assert.True(m_client.SetNamespace("S7COM:"))
        Assert.Equal(1US, m_client.NameSpaceIndex)
    End Sub

    <Fact>
    Public Sub GroupItemReceivesTheValueChangedOnTheServerAndWritesReadBack()
        Assert.True(m_client.Connect(Url()) AndAlso m_client.SetNamespace("S7COM:"))
        Using form As New Form
            Dim label As New Label
            Dim gruppe As New OPCUAGruppe(m_client)
            gruppe.Init("Test", "DB1.", form, 20)
            m_server.SetValue("DB1.Temperatur", "20")
            Assert.NotNull(gruppe.AddItem("Temperatur", label))
            Assert.True(WaitFor(Function() label.Text = "20"), label.Text)
            m_server.SetValue("DB1.Temperatur", "21.5")
            Assert.True(WaitFor(Function() label.Text = (21.5).ToString()), label.Text)

            Assert.True(gruppe.WriteValue("Sollwert", DataValueV.Format.Int, New Opc.Ua.DataValue(42)))
            Assert.Equal(42, m_server.GetNode("ns=1;s=DB1.Sollwert"))
            Assert.Equal(42, gruppe.ReadValue("Sollwert", DataValueV.Format.Int).Value)
            Assert.Null(gruppe.ReadValue("Fehlt", DataValueV.Format.Int))
            Assert.Contains(m_messages, Function(m) m.Contains("DB1.Fehlt"))
        End Using
    End Sub

    <Fact>
    Public Sub ConnectToAPortWhereNothingListensReportsAndReturnsFalse()
        Dim port As Integer = m_server.Port
        m_server.Stop()
        Assert.False(m_client.Connect("opc.tcp://localhost:" & port))
        Assert.Contains(m_messages, Function(m) m.StartsWith(Res(GetType(OPCUAClient), "Verbindung_zu_OPC_UA_Server")))
    End Sub
End Class
