' Stand-in for the OPC UA .NET SDK (Opc.Ua.Client): a Session that reads, writes and browses on the
' stand-in server and delivers the data changes of its subscriptions at their publishing interval.
Imports Opc.Ua

Namespace Opc.Ua.Client

    Public Class KeepAliveEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub KeepAliveEventHandler(ByVal session As Session, ByVal e As KeepAliveEventArgs)

    Public Class NotificationEventArgs
        Inherits EventArgs
        Public Property Subscription As Subscription
        Public Property NotificationMessage As NotificationMessage
    End Class

    Public Delegate Sub NotificationEventHandler(ByVal session As Session, ByVal e As NotificationEventArgs)

    Public Class MonitoredItem
        Public Property Handle As Object
        Public Property ClientHandle As UInteger
        Public Property StartNodeId As NodeId
        Public Property AttributeId As UInteger = Attributes.Value
        Public Property SamplingInterval As Integer
        Friend LastValue As String
    End Class

    Public Class Subscription
        Private Shared s_lastHandle As Integer = 0
        Private ReadOnly m_items As New List(Of MonitoredItem)
        Friend NextPublish As DateTime

        Public Property DisplayName As String
        Public Property PublishingEnabled As Boolean
        Public Property PublishingInterval As Integer = 100
        Public Property KeepAliveCount As UInteger
        Public Property LifetimeCount As UInteger
        Public Property MaxNotificationsPerPublish As UInteger
        Public Property Session As Session
        Public Property Created As Boolean

        Public Sub New()
        End Sub

        Public Sub New(ByVal template As Subscription)
            If template IsNot Nothing Then PublishingInterval = template.PublishingInterval
        End Sub

        ''' <summary>
        ''' Only marks the subscription as created once it is in a session; the real SDK creates it
        ''' on the server.
        ''' </summary>
        Public Sub Create()
            If Session Is Nothing Then Throw New InvalidOperationException("subscription not added to a session")
            Created = True
        End Sub

        ''' <summary>
        ''' Empty here, as is ApplyChanges; the real methods send changed settings and items to the
        ''' server.
        ''' </summary>
        Public Sub Modify()
        End Sub

        Public Sub ApplyChanges()
        End Sub

        Public Sub AddItem(ByVal item As MonitoredItem)
            SyncLock m_items
                s_lastHandle += 1
                item.ClientHandle = CUInt(s_lastHandle)
                m_items.Add(item)
            End SyncLock
        End Sub

        Public Sub RemoveItem(ByVal item As MonitoredItem)
            SyncLock m_items
                If Not m_items.Remove(item) Then Throw New ArgumentException("monitored item is not in this subscription")
            End SyncLock
        End Sub

        Public Function FindItemByClientHandle(ByVal clientHandle As UInteger) As MonitoredItem
            SyncLock m_items
                Return m_items.FirstOrDefault(Function(i) i.ClientHandle = clientHandle)
            End SyncLock
        End Function

        Friend Function Items() As MonitoredItem()
            SyncLock m_items
                Return m_items.ToArray()
            End SyncLock
        End Function
    End Class

    Public Class Browser
        Private ReadOnly m_session As Session
        ''' <summary>
        ''' Ignored here: Browse returns every node the server lists, while the real Browser follows
        ''' only this reference type.
        ''' </summary>
        Public Property ReferenceTypeId As NodeId

        Public Sub New(ByVal session As Session)
            m_session = session
        End Sub

        Public Function Browse(ByVal nodeId As NodeId) As ReferenceDescriptionCollection
            Dim result As New ReferenceDescriptionCollection
            Dim answer As String = m_session.Channel.Request("BROWSE " & nodeId.ToString())
            For Each id As String In answer.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim node As NodeId = NodeId.Parse(id)
                result.Add(New ReferenceDescription With {.NodeId = node, .DisplayName = CStr(node.Identifier).Split("."c).Last()})
            Next
            Return result
        End Function
    End Class

    Public Class Session
        Private ReadOnly m_subscriptions As New List(Of Subscription)
        Private m_worker As Threading.Thread
        Private m_closed As Boolean

        Public Event KeepAlive As KeepAliveEventHandler
        Public Event Notification As NotificationEventHandler

        Public Property ReturnDiagnostics As DiagnosticsMasks
        Public ReadOnly Property DefaultSubscription As New Subscription
        Public ReadOnly Property Channel As SessionChannel

        ''' <summary>
        ''' configuration and endpoint are ignored here; the real Session uses them to connect.
        ''' </summary>
        Public Sub New(ByVal channel As SessionChannel, ByVal configuration As ApplicationConfiguration, ByVal endpoint As ConfiguredEndpoint)
            Me.Channel = channel
        End Sub

        ''' <summary>
        ''' identity is ignored here; the real Open activates the session with it.
        ''' </summary>
        Public Sub Open(ByVal sessionName As String, ByVal identity As UserIdentity)
            Channel.Request("HELLO " & Uri.EscapeDataString(sessionName))
            m_worker = New Threading.Thread(AddressOf Publish)
            m_worker.IsBackground = True
            m_worker.Start()
        End Sub

        Public Sub Close(ByVal timeout As Integer)
            m_closed = True
            Channel.Close()
            If m_worker IsNot Nothing Then m_worker.Join(timeout)
        End Sub

        Public Function Read(ByVal requestHeader As Object, ByVal maxAge As Double, ByVal timestamps As TimestampsToReturn,
                             ByVal nodesToRead As ReadValueIdCollection, ByRef results As DataValueCollection,
                             ByRef diagnosticInfos As DiagnosticInfoCollection) As ResponseHeader
            results = New DataValueCollection
            diagnosticInfos = New DiagnosticInfoCollection
            For Each node As ReadValueId In nodesToRead
                results.Add(ReadValue(node.NodeId))
            Next
            Return New ResponseHeader
        End Function

        Public Function ReadValue(ByVal nodeId As NodeId) As DataValue
            Return New DataValue(Wire.Decode(Channel.Request("READ " & nodeId.ToString())))
        End Function

        Public Function Write(ByVal requestHeader As Object, ByVal nodesToWrite As WriteValueCollection,
                              ByRef results As StatusCodeCollection, ByRef diagnosticInfos As DiagnosticInfoCollection) As ResponseHeader
            results = New StatusCodeCollection
            diagnosticInfos = New DiagnosticInfoCollection
            For Each node As WriteValue In nodesToWrite
                Channel.Request("WRITE " & node.NodeId.ToString() & " " & Wire.Encode(node.Value.Value))
                ' Every node gets status 0 (Good) here, whatever the server answers; the real
                ' service reports each node's own status.
                results.Add(New StatusCode(0))
            Next
            Return New ResponseHeader
        End Function

        Public Function AddSubscription(ByVal subscription As Subscription) As Boolean
            subscription.Session = Me
            SyncLock m_subscriptions
                m_subscriptions.Add(subscription)
            End SyncLock
            Return True
        End Function

        Public Function RemoveSubscription(ByVal subscription As Subscription) As Boolean
            SyncLock m_subscriptions
                Return m_subscriptions.Remove(subscription)
            End SyncLock
        End Function

        ''' <summary>
        ''' Samples the items of every created subscription at its publishing interval and raises
        ''' Notification with the changed ones; raises KeepAlive about once a second.
        ''' </summary>
        Private Sub Publish()
            Dim nextKeepAlive As DateTime = DateTime.Now
            Try
                Do Until m_closed
                    Dim subs As Subscription()
                    SyncLock m_subscriptions
                        subs = m_subscriptions.Where(Function(s) s.Created AndAlso s.PublishingEnabled).ToArray()
                    End SyncLock
                    For Each s As Subscription In subs
                        If DateTime.Now < s.NextPublish Then Continue For
                        s.NextPublish = DateTime.Now.AddMilliseconds(s.PublishingInterval)
                        Dim message As New NotificationMessage
                        For Each item As MonitoredItem In s.Items()
                            ' SamplingInterval is ignored here. Each item is read once per
                            ' publishing interval and reported only when the server's answer text
                            ' differs from the last one kept in LastValue.
                            Dim value As String = Channel.Request("READ " & item.StartNodeId.ToString())
                            If value <> item.LastValue Then
                                item.LastValue = value
                                message.NotificationData.Add(New MonitoredItemNotification With {.ClientHandle = item.ClientHandle, .Value = New DataValue(Wire.Decode(value))})
                            End If
                        Next
                        If message.NotificationData.Count > 0 Then
                            RaiseEvent Notification(Me, New NotificationEventArgs With {.Subscription = s, .NotificationMessage = message})
                        End If
                    Next
                    If DateTime.Now >= nextKeepAlive Then
                        Channel.Request("PING")
                        nextKeepAlive = DateTime.Now.AddSeconds(1)
                        RaiseEvent KeepAlive(Me, New KeepAliveEventArgs)
                    End If
                    Threading.Thread.Sleep(20)
                Loop
            Catch ex As Exception
                ' The connection ended: no more notifications or keep-alives.
            End Try
        End Sub
    End Class

End Namespace
