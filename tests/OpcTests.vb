Imports OPCVerbindung

Public Class OpcTests
    Implements IDisposable

    Private ReadOnly m_server As New Simulator.OpcServer(0)
    Private ReadOnly m_client As New OPCUAClient()
    ''' <summary>
    ''' Collects every NewMessage text. Tests look in it for a named node or namespace, or for a
    ''' prefix from the client's resources.
    ''' </summary>
    Private ReadOnly m_messages As New List(Of String)

    ''' <summary>
    ''' xUnit builds a new instance per test, so each test has its own started server, client and
    ''' list. The handler is attached before any Connect, so connect messages are captured too.
    ''' </summary>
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
        ' An unknown namespace gives False and a message naming it. "S7COM:" then resolves to
        ' index 1, the ns=1 seen in the node ids below.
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
            ' The "DB1." prefix goes before every item name. "Temperatur" watches DB1.Temperatur,
            ' "Sollwert" writes ns=1;s=DB1.Sollwert, and "Fehlt" is reported as DB1.Fehlt.
            gruppe.Init("Test", "DB1.", form, 20)
            ' The value is set before AddItem, so "20" can only reach the label through the item's
            ' first delivery.
            m_server.SetValue("DB1.Temperatur", "20")
            Dim handle As Object = gruppe.AddItem("Temperatur", label)
            Assert.NotNull(handle)
            Assert.True(WaitFor(Function() label.Text = "20"), label.Text)
            m_server.SetValue("DB1.Temperatur", "21.5")
            ' The expected text is the Double formatted in the current culture, e.g. "21,5" under
            ' a decimal comma.
            Assert.True(WaitFor(Function() label.Text = (21.5).ToString()), label.Text)
            gruppe.RemoveItem(handle)
            Assert.DoesNotContain(m_messages, Function(m) m.StartsWith(Res(GetType(OPCUAClient), "OPC_Item_konnte_nicht_entfernt_werden")))

            Assert.True(gruppe.WriteValue("Sollwert", DataValueV.Format.Int, New Opc.Ua.DataValue(42)))
            Assert.Equal(42, m_server.GetNode("ns=1;s=DB1.Sollwert"))
            Assert.Equal(42, gruppe.ReadValue("Sollwert", DataValueV.Format.Int).Value)
            ' Reading a node the server lacks returns Nothing and reports the full id.
            Assert.Null(gruppe.ReadValue("Fehlt", DataValueV.Format.Int))
            Assert.Contains(m_messages, Function(m) m.Contains("DB1.Fehlt"))
        End Using
    End Sub

    ''' <summary>
    ''' Adds items with a callback and no control. Each delivered value is queued as text in a
    ''' ConcurrentQueue, so whichever thread delivers it can enqueue.
    ''' </summary>
    Private Class CountingGroup
        Inherits OPCUAGruppe
        Public ReadOnly Values As New Concurrent.ConcurrentQueue(Of String)

        Public Sub New(ByVal client As OPCUAClient)
            MyBase.New(client)
        End Sub

        Public Sub Watch(ByVal itemId As String)
            AddItem(itemId, Nothing, Sub(h, v) Values.Enqueue(CStr(v.Value)))
        End Sub
    End Class

    ''' <summary>
    ''' Sets the node to value and then to a next value, and returns how often the callbacks of
    ''' the lists got the first one once the next one has reached them all.
    ''' </summary>
    Private Function Deliveries(ByVal value As Integer, ByVal ParamArray lists As Concurrent.ConcurrentQueue(Of String)()) As Integer()
        ' For value 1 the node goes to "1" and then "2". The count of "1" is taken only after "2"
        ' has reached every list, so a repeated "1" delivered before that is counted.
        For Each v As Integer In {value, value + 1}
            m_server.SetValue("DB1.Zaehler", CStr(v))
            Assert.True(WaitFor(Function() lists.All(Function(l) l.Contains(CStr(v)))))
        Next
        Return lists.Select(Function(l) l.Where(Function(x) x = CStr(value)).Count()).ToArray()
    End Function

    <Fact>
    Public Sub EachChangeReachesItsItemOnceWithSeveralGroupsOnOneSession()
        Assert.True(m_client.Connect(Url()) AndAlso m_client.SetNamespace("S7COM:"))
        Using form As New Form
            Dim fromClient As New Concurrent.ConcurrentQueue(Of String)
            Dim first As Siemens.OpcUA.Subscription = m_client.AddGroup("A", 20)
            ' Group B is never used. It only adds another group to the same session.
            m_client.AddGroup("B", 20)
            first.AddDataMonitoredItem(New Opc.Ua.NodeId("DB1.Zaehler", m_client.NameSpaceIndex), Nothing,
                                       Sub(h, v) fromClient.Enqueue(CStr(v.Value)), 20, Nothing)
            Dim gruppe As New CountingGroup(m_client)
            gruppe.Init("C", "DB1.", form, 20)
            gruppe.Watch("Zaehler")
            ' {1, 1} means the direct item and the group item each got "1" exactly once.
            Assert.Equal({1, 1}, Deliveries(1, fromClient, gruppe.Values))

            gruppe.RemoveGroup()
            gruppe.Init("C", "DB1.", form, 20)
            gruppe.Watch("Zaehler")
            ' The queues still hold "1" and "2" from the first round, so this round uses 3 and 4,
            ' whose strings are not in them yet.
            Assert.Equal({1, 1}, Deliveries(3, fromClient, gruppe.Values))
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
