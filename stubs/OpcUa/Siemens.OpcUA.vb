' Stand-in for the helper namespace Siemens.OpcUA that came with the OPC UA SDK samples: a
' subscription wrapper whose monitored items call back with the client's own handle.
Namespace Siemens.OpcUA

    Public Delegate Sub valueChanged(ByVal clientHandle As Object, ByVal value As Opc.Ua.DataValue)

    Public Class ClientMonitoredItemData
        Public callback As valueChanged
        Public clientHandle As Object
    End Class

    Public Class Subscription
        Public Session As Opc.Ua.Client.Session
        Public innerSubscription As Opc.Ua.Client.Subscription

        ''' <summary>
        ''' Adds a monitored item whose data changes call callback(clientHandle, value); the item
        ''' itself is handed back as the server handle.
        ''' </summary>
        Public Sub AddDataMonitoredItem(ByVal nodeId As Opc.Ua.NodeId, ByVal clientHandle As Object, ByVal callback As valueChanged,
                                        ByVal samplingRate As Integer, ByRef monitoredItemServerHandle As Object)
            Dim item As New Opc.Ua.Client.MonitoredItem With {
                .StartNodeId = nodeId,
                .SamplingInterval = samplingRate,
                .Handle = New ClientMonitoredItemData With {.callback = callback, .clientHandle = clientHandle}}
            innerSubscription.AddItem(item)
            innerSubscription.ApplyChanges()
            monitoredItemServerHandle = item
        End Sub

        Public Sub RemoveMonitoredItem(ByVal monitoredItemServerHandle As Object)
            innerSubscription.RemoveItem(CType(monitoredItemServerHandle, Opc.Ua.Client.MonitoredItem))
            innerSubscription.ApplyChanges()
        End Sub
    End Class

End Namespace
