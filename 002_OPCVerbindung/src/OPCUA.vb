' Wraps one OPC UA client session and organises data subscriptions on it for a Windows Forms front
' end. OPCUAClient.Connect builds the application configuration, endpoint, secure channel and
' session, and every other member uses that session, so Connect must succeed first. SetNamespace
' then looks up a namespace URI on the server and stores its index, which OPCUAGruppe combines
' with its connection prefix to build string NodeIds. Subscriptions come either from AddGroup or
' from OPCUAGruppe.Init, and each class's Notification handler serves only its own subscriptions,
' passing each changed value to the callback stored on the monitored item. Failures are reported
' as text through the client's NewMessage event or rethrown, depending on the method.
Imports System.Collections.Generic
Imports Opc.Ua
Imports Opc.Ua.Client
Imports Siemens.OpcUA
Imports VerbindungAllgemein

Public Class OPCUAClient
    'Member mit getter und setter 
    Private m_NameSpaceIndex As UShort = 0
    ''' <summary>
    ''' Assigned by Connect and dereferenced by nearly every other member, so calls made before a
    ''' Connect have no session to use; if Open fails, this already holds the unopened session.
    ''' </summary>
    Private m_Session As Opc.Ua.Client.Session = Nothing
    ''' <summary>
    ''' Created lazily by Browse and cleared by a successful Disconnect, so the next Browse builds a
    ''' new browser on whatever session is current.
    ''' </summary>
    Private m_Browser As Opc.Ua.Client.Browser = Nothing

    ''' <summary>
    ''' Groups created through AddGroup; Session_Notification uses it to tell them apart from
    ''' OPCUAGruppe subscriptions on the same session, and RemoveGroup/RemoveAllGroup keep it in
    ''' step with the server.
    ''' </summary>
    Dim OPCGroupList As New List(Of Siemens.OpcUA.Subscription)
 


    ''' <summary>
    ''' Connect, SetNamespace and Disconnect report failures through this event instead of throwing;
    ''' OPCUAGruppe reports through it as well via SendError.
    ''' </summary>
    Public Event NewMessage(ByVal Sender As Object, ByVal e As SPSVerbindung.TextMessageEventArgs)
    ''' <summary>
    ''' Raised once for every CertificateValidation event of the configuration built in Connect, so
    ''' code outside the class can take part in certificate checks.
    ''' </summary>
    Public Event CertificateEvent As CertificateValidationEventHandler


    ''' <summary>
    ''' Exposes the session to OPCUAGruppe; the setter body is empty, so assignments have no effect
    ''' and only Connect replaces the session.
    ''' </summary>
    Public Property Session() As Opc.Ua.Client.Session
        Get
            Return m_Session
        End Get
        Set(ByVal value As Opc.Ua.Client.Session)

        End Set
    End Property
    ''' <summary>
    ''' Read-only in effect as well: the setter does nothing, and only SetNamespace changes the
    ''' stored index.
    ''' </summary>
    Public Property NameSpaceIndex() As UShort
        Get
            Return m_NameSpaceIndex
        End Get
        Set(ByVal value As UShort)

        End Set
    End Property
    ''' <summary>
    ''' Steps run in a fixed order: configuration, endpoint, message context, optional endpoint
    ''' update, client certificate, channel, session, then Open. Any exception becomes an error
    ''' message and a False result.
    ''' </summary>
    Public Function Connect(ByVal Url As String) As Boolean
        Try

            ' Zertifikat erzeugen
            Dim configuration As ApplicationConfiguration = OPCUAHelpers.CreateClientConfiguration()

            ' Endpoint erzeugen
            Dim endpointDescription As EndpointDescription = OPCUAHelpers.CreateEndpointDescription(Url)
            Dim endpointConfiguration As Opc.Ua.EndpointConfiguration = Opc.Ua.EndpointConfiguration.Create(configuration)
            ' Milliseconds, so each service call may take up to 300 seconds (five minutes) before
            ' it times out.
            endpointConfiguration.OperationTimeout = 300000

            ' Selects the UA binary encoding rather than XML for the channel.
            endpointConfiguration.UseBinaryEncoding = True

            Dim endpoint As New ConfiguredEndpoint(Nothing, endpointDescription, endpointConfiguration)

            ' Krüppel TCP binary Channel erzeugen
            Dim messageContext As BindingFactory = BindingFactory.Create(configuration, New ServiceMessageContext())

            ' Updated Endpoint Config
            If endpoint.UpdateBeforeConnect Then
                ' Fetches the server's endpoints and refreshes the configured endpoint;
                ' endpointConfiguration is re-read so that the channel below is created with the
                ' server's settings.
                endpoint.UpdateFromServer(messageContext)
                endpointConfiguration = endpoint.Configuration
            End If

            ' Zertifikate validieren
            Dim clientCertificate As System.Security.Cryptography.X509Certificates.X509Certificate2 = configuration.SecurityConfiguration.ApplicationCertificate.Find()
            ' Each Connect call builds a new configuration, so the handler is attached once per
            ' configuration rather than piling up on one object.
            AddHandler configuration.CertificateValidator.CertificateValidation, AddressOf CertificateValidator_CertificateValidation

            ' Channel erzeugen
            Dim channel As SessionChannel = SessionChannel.Create(configuration, endpointDescription, endpointConfiguration, messageContext, clientCertificate, Nothing)

            ' Session erzeugen
            m_Session = New Opc.Ua.Client.Session(channel, configuration, endpoint)
            m_Session.ReturnDiagnostics = DiagnosticsMasks.All ' Dignostic-Informationen einholen. (für Fehlerinfos bei z.B. read-requests

            ' Event-Handler einrichten : Keepalive für bestehende connection 
            AddHandler m_Session.KeepAlive, AddressOf Session_KeepAlive

            ' Session öffnen
            Dim identity As New UserIdentity()
            ' A UserIdentity made without arguments opens the session anonymously; the string is
            ' the session name shown to the server.
            m_Session.Open("SPSLog OPC UA client - main session", identity)

        Catch ex As Exception
            SendError(My.Resources.Resources.Verbindung_zu_OPC_UA_Server + " '" + Url + "' " + My.Resources.Resources.konnte_nicht_hergestellt_werden + ":  " + ex.Message)
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Same sequence as Connect(Url) for an endpoint description the caller already has, but
    ''' without the UpdateFromServer step and without attaching the KeepAlive handler.
    ''' </summary>
    Public Function Connect(ByVal endpointDescription As EndpointDescription) As Boolean
        Try

            ' Zertifikat erzeugen
            Dim configuration As ApplicationConfiguration = OPCUAHelpers.CreateClientConfiguration()

            ' Endpoint erzeugen
            Dim endpointConfiguration As Opc.Ua.EndpointConfiguration = Opc.Ua.EndpointConfiguration.Create(configuration)
            endpointConfiguration.OperationTimeout = 300000

            endpointConfiguration.UseBinaryEncoding = True

            Dim endpoint As New ConfiguredEndpoint(Nothing, endpointDescription, endpointConfiguration)

            ' Krüppel TCP binary Channel erzeugen
            Dim messageContext As BindingFactory = BindingFactory.Create(configuration, New ServiceMessageContext())

            ' Zertifikate validieren
            Dim clientCertificate As System.Security.Cryptography.X509Certificates.X509Certificate2 = configuration.SecurityConfiguration.ApplicationCertificate.Find()
            AddHandler configuration.CertificateValidator.CertificateValidation, AddressOf CertificateValidator_CertificateValidation

            ' Channel erzeugen
            Dim channel As SessionChannel = SessionChannel.Create(configuration, endpointDescription, endpointConfiguration, messageContext, clientCertificate, Nothing)

            ' Session erzeugen
            m_Session = New Opc.Ua.Client.Session(channel, configuration, endpoint)
            m_Session.ReturnDiagnostics = DiagnosticsMasks.All ' Dignostic-Informationen einholen. (für Fehlerinfos bei z.B. read-requests

            ' Session öffnen
            Dim identity As New UserIdentity()
            m_Session.Open("SPSLog OPC UA client - main session", identity)

        Catch ex As Exception
            SendError(My.Resources.Resources.Verbindung_zu_OPC_UA_Server + " '" + endpointDescription.ToString() + "' " + My.Resources.Resources.konnte_nicht_hergestellt_werden + ":  " + ex.Message)
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Reads Server_NamespaceArray in one round trip and searches it for an exact, case-sensitive
    ''' match. For example, with the table {"A", "B", "C"} and NamespaceString "C", the index stored
    ''' is 2. On any failure it sends an error message and returns False, leaving the previous index
    ''' in place.
    ''' </summary>
    Public Function SetNamespace(ByVal NamespaceString As String) As Boolean
        Try
            ' Browse Namespcaes
            Dim nodesToRead As New Opc.Ua.NodeIdCollection
            Dim results As Opc.Ua.DataValueCollection = Nothing
            nodesToRead.Add(Opc.Ua.Variables.Server_NamespaceArray)
            ReadValues(nodesToRead, results)
            ' Throws unless exactly one result came back and its value is not a StringCollection;
            ' the value is then converted late-bound into a String array below.
            If results.Count <> 1 Or TypeOf (results.ElementAt(0).Value) Is Opc.Ua.StringCollection Then
                Throw New Exception("Reading namespace table returned unexptected result")
            End If
            Dim NamespaceTable() As String = results.ElementAt(0).Value
            Dim counter As Integer
            ' The first match wins, so a URI listed twice resolves to its lower index.
            For counter = 0 To NamespaceTable.Count - 1
                If NamespaceTable.ElementAt(counter).Equals(NamespaceString) Then
                    m_NameSpaceIndex = counter
                    Return True
                End If
            Next
            ' Reached only when no entry matched; the exception is caught just below and turned
            ' into an error message.
            Throw New Exception("Namespace " + NamespaceString + " not found in server namespace table")
        Catch ex As Exception
            SendError(My.Resources.Resources.Namespace_konnte_nicht_ausgelesen_werden + ": " + ex.Message)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Closes the session with a 10000 ms (10 second) timeout and returns 0, or -1 after an error
    ''' message. The browser is dropped only on success; m_Session keeps referring to the closed
    ''' session.
    ''' </summary>
    Public Function Disconnect() As Integer
        Try
            m_Session.Close(10000)
        Catch ex As Exception
            SendError(My.Resources.Resources.Fehler_beim_Trennen_der_Verbindung_zum_OPC_Server + ": " + ex.Message)
            Return -1
        End Try
        m_Browser = Nothing
        Return 0
    End Function


    ''' <summary>
    ''' Follows hierarchical references only, reusing one browser per session. Exceptions are
    ''' rethrown, so when the method returns at all the status is 0, and browseResults is Nothing if
    ''' the call failed.
    ''' </summary>
    Public Function Browse(ByVal nodeId As Opc.Ua.NodeId, ByRef browseResults As Opc.Ua.ReferenceDescriptionCollection) As Integer
        Dim status As Integer = 0
        If m_Browser Is Nothing Then
            m_Browser = New Opc.Ua.Client.Browser(m_Session)
        End If
        m_Browser.ReferenceTypeId = Opc.Ua.ReferenceTypes.HierarchicalReferences
        browseResults = Nothing
        Try
            browseResults = m_Browser.Browse(nodeId)
        Catch ex As Exception
            status = -1
            Throw ex
        End Try
        Return status
    End Function

    ''' <summary>
    ''' Raw multi-read with caller-built ReadValueIds; maxAge 0 asks for current values with both
    ''' timestamps, and the diagnostics are discarded.
    ''' </summary>
    Public Sub Read(ByVal nodesToRead As Opc.Ua.ReadValueIdCollection, ByRef results As Opc.Ua.DataValueCollection)
        results = Nothing
        Dim diagnosticInfos As Opc.Ua.DiagnosticInfoCollection = Nothing
        Try
            m_Session.Read(Nothing, 0, Opc.Ua.TimestampsToReturn.Both, nodesToRead, results, diagnosticInfos)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Builds one ReadValueId per NodeId for the Value attribute and reads them all in one request,
    ''' so results come back in the same order as nodesToRead. Exceptions are rethrown to the
    ''' caller.
    ''' </summary>
    Public Function ReadValues(ByVal nodesToRead As Opc.Ua.NodeIdCollection, ByRef results As Opc.Ua.DataValueCollection) As Opc.Ua.ResponseHeader
        Dim response As Opc.Ua.ResponseHeader = Nothing
        results = Nothing
        Dim diagnosticInfos As Opc.Ua.DiagnosticInfoCollection = Nothing

        Dim ReadValueCol As New Opc.Ua.ReadValueIdCollection
        Try
            'masake Collection für Multi Read füllen
            For Each nodeToRead As Opc.Ua.NodeId In nodesToRead
                Dim ReadValue As New Opc.Ua.ReadValueId()
                ReadValue.NodeId = nodeToRead
                ReadValue.AttributeId = Opc.Ua.Attributes.Value

                ReadValueCol.Add(ReadValue)
            Next

            response = m_Session.Read(Nothing, 0, Opc.Ua.TimestampsToReturn.Both, ReadValueCol, results, diagnosticInfos)

        Catch ex As Exception
            Throw ex
        End Try

        Return response
    End Function

    Public Sub WriteValues(ByVal nodesToWrite As Opc.Ua.NodeIdCollection,
                           ByVal values As Opc.Ua.DataValueCollection,
                           ByRef results As Opc.Ua.StatusCodeCollection)

        results = Nothing
        Dim diagnosticInfos As Opc.Ua.DiagnosticInfoCollection = Nothing

        Dim WriteValueCol As New Opc.Ua.WriteValueCollection

        Try
            'masake Collection für Multi Wite füllen
            For Each nodeToWrite As Opc.Ua.NodeId In nodesToWrite
                Dim WriteValue As New Opc.Ua.WriteValue()
                WriteValue.NodeId = nodeToWrite
                WriteValue.AttributeId = Opc.Ua.Attributes.Value
                Throw New Exception("Not implementet")
            Next
            m_Session.Write(Nothing, WriteValueCol, results, diagnosticInfos)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Starts from the session's DefaultSubscription settings, then overrides them. With the
    ''' default 100 ms interval, KeepAliveCount 10 means an empty keep-alive after about 1 second
    ''' without changes, and LifetimeCount 100 lets the subscription live about 10 seconds without
    ''' publish requests.
    ''' </summary>
    Public Function AddGroup(ByVal SubscriptionName As String,
                            Optional ByVal publishingInterval As Integer = 100,
                            Optional ByVal GroupDeadBand As Integer = 0) As Siemens.OpcUA.Subscription

        Dim gruppe As New Siemens.OpcUA.Subscription
        Try
            Dim subscription As New Opc.Ua.Client.Subscription(m_Session.DefaultSubscription)

            subscription.DisplayName = SubscriptionName
            subscription.PublishingEnabled = True
            subscription.PublishingInterval = publishingInterval
            subscription.KeepAliveCount = 10
            subscription.LifetimeCount = 100
            ' At most 100 item notifications per publish message; further changes go into later
            ' messages.
            subscription.MaxNotificationsPerPublish = 100
            m_Session.AddSubscription(subscription)
            ' The subscription must be added to the session before Create, because Create sends it
            ' to the server through that session.
            subscription.Create()

            'Event
            ' add the notification callback, once for all groups of this client.
            RemoveHandler m_Session.Notification, AddressOf Session_Notification
            ' Removing first keeps exactly one client handler attached, however many groups are
            ' added, because RemoveHandler on a handler that is not attached does nothing.
            AddHandler m_Session.Notification, AddressOf Session_Notification

            ' The wrapper keeps both the session and the stack subscription; Session_Notification
            ' matches incoming messages against innerSubscription.
            gruppe.Session = m_Session
            gruppe.innerSubscription = subscription
            OPCGroupList.Add(gruppe)

        Catch ex As Exception
            Throw ex
        End Try

        Return gruppe
    End Function

    ''' <summary>
    ''' Sets the new interval locally, then Modify sends it to the server; exceptions propagate to
    ''' the caller.
    ''' </summary>
    Public Sub ModifyGruppe(ByVal subscription As Siemens.OpcUA.Subscription, ByVal publishingInterval As Integer)
        Try
            subscription.innerSubscription.PublishingInterval = publishingInterval
            subscription.innerSubscription.Modify()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' The list entry is removed only after the server call succeeds, because a rethrown exception
    ''' skips the Remove.
    ''' </summary>
    Public Sub RemoveGroup(ByVal subscription As Siemens.OpcUA.Subscription)
        Try
            m_Session.RemoveSubscription(subscription.innerSubscription)
        Catch ex As Exception
            Throw ex
        End Try

        OPCGroupList.Remove(subscription)
    End Sub

    ''' <summary>
    ''' If any removal throws, the exception leaves before Clear, so the list still holds every
    ''' entry, including those already removed from the server.
    ''' </summary>
    Public Sub RemoveAllGroup()
        Try
            For Each subscription As Siemens.OpcUA.Subscription In OPCGroupList
                m_Session.RemoveSubscription(subscription.innerSubscription)
            Next
        Catch ex As Exception
            Throw ex
        End Try

        OPCGroupList.Clear()
    End Sub

    ''' <summary>
    ''' Passes the validator's event straight through to CertificateEvent subscribers.
    ''' </summary>
    Private Sub CertificateValidator_CertificateValidation(ByVal validator As CertificateValidator, ByVal e As CertificateValidationEventArgs)
        RaiseEvent CertificateEvent(validator, e)
    End Sub

    ''' <summary>
    ''' Attached only by Connect(Url); it does nothing with the keep-alive.
    ''' </summary>
    Private Sub Session_KeepAlive(ByVal session As Opc.Ua.Client.Session, ByVal e As KeepAliveEventArgs)
    End Sub


    ''' <summary>
    ''' Runs for every subscription on the session. Empty keep-alive messages and subscriptions not
    ''' created by AddGroup are skipped. Each data change is then routed through its client handle
    ''' to the ClientMonitoredItemData stored on the monitored item, on the thread that raised the
    ''' event.
    ''' </summary>
    Private Sub Session_Notification(ByVal session As Opc.Ua.Client.Session, ByVal e As NotificationEventArgs)
        Dim notificationMessage As Opc.Ua.NotificationMessage = e.NotificationMessage

        ' Keep-alive messages carry no notification data and are skipped, as are the
        ' subscriptions of OPCUAGruppe on the same session.
        If (notificationMessage.NotificationData.Count = 0) Then Return
        ' Compares references, so only the exact stack subscriptions kept in OPCGroupList pass.
        If Not OPCGroupList.Exists(Function(g) g.innerSubscription Is e.Subscription) Then Return

        For Each notification As Opc.Ua.MonitoredItemNotification In notificationMessage.GetDataChanges(False)
            Dim item As Opc.Ua.Client.MonitoredItem = e.Subscription.FindItemByClientHandle(notification.ClientHandle)

            If (item Is Nothing) Then
                ' message already in queue when monitored item deleted - just ignore it.
            Else
                ' each monitored item is configure to store a client handle in the ObjectTag.
                Dim monitoredClientHandle As ClientMonitoredItemData = item.Handle
                ' The callback receives the caller's clientHandle and the new DataValue; any
                ' thread switching is left to the callback.
                monitoredClientHandle.callback(monitoredClientHandle.clientHandle, (notification.Value))
            End If

        Next
    End Sub

#Region "Send Message"
    ''' <summary>
    ''' Message, SendWarning and SendError only pick the message type; all three end in
    ''' SendMessage(strText, typ).
    ''' </summary>
    Public Sub SendMessage(ByVal strText As String)
        SendMessage(strText, SPSVerbindung.TextMessageEventArgs.Messagetyp.Message)
    End Sub
    Public Sub SendWarning(ByVal strText As String)
        SendMessage(strText, SPSVerbindung.TextMessageEventArgs.Messagetyp.Warning)
    End Sub
    Public Sub SendError(ByVal strText As String)
        SendMessage(strText, SPSVerbindung.TextMessageEventArgs.Messagetyp.Error)
    End Sub

    ''' <summary>
    ''' Wraps the text and type in event arguments and hands them to the overridable OnNewMessage.
    ''' </summary>
    Public Sub SendMessage(ByVal strText As String, ByVal typ As SPSVerbindung.TextMessageEventArgs.Messagetyp)
        Dim e As New SPSVerbindung.TextMessageEventArgs(strText, typ)
        OnNewMessage(Me, e)
    End Sub
    ''' <summary>
    ''' Derived classes can intercept messages here; the event is always raised with Me as sender,
    ''' whatever Sender was passed.
    ''' </summary>
    Protected Overridable Sub OnNewMessage(ByVal Sender As Object, ByVal e As SPSVerbindung.TextMessageEventArgs)
        RaiseEvent NewMessage(Me, e)
    End Sub
#End Region

End Class
''' <summary>
''' One subscription bound to a form. It uses the client's session, prefixes every item ID with its
''' connection string, and marshals value changes onto the form's UI thread.
''' </summary>
Public Class OPCUAGruppe
    Implements VerbindungAllgemein.IGruppe
    ''' <summary>
    ''' Form whose thread OnDataChange uses to update controls.
    ''' </summary>
    Protected m_form As System.Windows.Forms.Form
    Protected m_OPCUAClient As OPCUAClient
    Protected m_Subscription As Siemens.OpcUA.Subscription = Nothing
    ''' <summary>
    ''' Prefix joined to every ItemID before building a NodeId.
    ''' </summary>
    Protected m_Verbindung As String
    ''' <summary>
    ''' Only stores the client; Init must run before AddItem or RemoveItem.
    ''' </summary>
    Sub New(ByVal OPCUAServer As OPCUAClient)
        m_OPCUAClient = OPCUAServer
    End Sub
    ''' <summary>
    ''' Uses the same subscription settings as OPCUAClient.AddGroup. Errors are reported rather than
    ''' thrown, and each call attaches a Notification handler for this group.
    ''' </summary>
    Public Function Init(ByVal SubscriptionName As String, ByVal Verbindung As String, ByVal Formular As System.Windows.Forms.Form, Optional ByVal publishingInterval As Integer = 100,
                            Optional ByVal GroupDeadBand As Integer = 0) As Siemens.OpcUA.Subscription
        m_Verbindung = Verbindung
        m_form = Formular
        Dim gruppe As New Siemens.OpcUA.Subscription
        Try
            Dim subscription As New Opc.Ua.Client.Subscription(m_OPCUAClient.Session.DefaultSubscription)

            subscription.DisplayName = SubscriptionName
            subscription.PublishingEnabled = True
            subscription.PublishingInterval = publishingInterval
            subscription.KeepAliveCount = 10
            subscription.LifetimeCount = 100
            subscription.MaxNotificationsPerPublish = 100
            m_OPCUAClient.Session.AddSubscription(subscription)
            subscription.Create()

            'Event
            ' add the notification callback.
            AddHandler m_OPCUAClient.Session.Notification, AddressOf Session_Notification

            gruppe.Session = m_OPCUAClient.Session
            gruppe.innerSubscription = subscription
            ' Set only after Create succeeded, which is what AddItem and RemoveItem test for.
            m_Subscription = gruppe
        Catch ex As Exception
            ' Errors are reported, not thrown. The returned subscription then has no inner
            ' subscription, m_Subscription stays Nothing, and AddItem throws "not initialized".
            m_OPCUAClient.SendError(My.Resources.Resources.OPC_Gruppe_konnte_nicht_hinzugefuegt_werden + ": " + ex.Message)
        End Try
        Return gruppe
    End Function
    ''' <summary>
    ''' Removes the subscription on the server; the handler is detached and the group reset only if
    ''' that succeeds, because exceptions are rethrown first.
    ''' </summary>
    Public Sub RemoveGroup()
        Try
            m_OPCUAClient.Session.RemoveSubscription(m_Subscription.innerSubscription)
        Catch ex As Exception
            Throw ex
        End Try
        RemoveHandler m_OPCUAClient.Session.Notification, AddressOf Session_Notification
        m_Subscription = Nothing
    End Sub
    ''' <summary>
    ''' Uses OnDataChange as the callback, so objReference should be one of the control types it
    ''' handles.
    ''' </summary>
    Public Overridable Function AddItem(ByVal ItemID As String, ByVal objReference As Object) As Object
        Return AddItem(ItemID, objReference, AddressOf OnDataChange)
    End Function
    ''' <summary>
    ''' Builds a string NodeId from m_Verbindung + ItemID in the client's namespace index; for
    ''' example, prefix "P." and ItemID "T1" give the identifier "P.T1". It returns the server
    ''' handle, or Nothing after an error message.
    ''' </summary>
    Protected Function AddItem(ByVal ItemID As String, ByVal objReference As Object, ByVal callback As valueChanged) As Object
        If m_Subscription Is Nothing Then
            Throw New ApplicationException("OPC group not initialized")
        End If
        Dim monitoredItemServerHandle As Object = Nothing
        Try
            Dim strItemID = (m_Verbindung + ItemID)
            m_Subscription.AddDataMonitoredItem(New Opc.Ua.NodeId(strItemID, m_OPCUAClient.NameSpaceIndex),
                                       objReference,
                                       callback,
                                       100,
                                       monitoredItemServerHandle)
        Catch ex As Exception
            m_OPCUAClient.SendError(My.Resources.Resources.OPC_Item_konnte_nicht_hinzugefuegt_werden + ": " + ItemID + " (" + ex.Message + ")")
        End Try
        Return monitoredItemServerHandle
    End Function
    ''' <summary>
    ''' Both the group and the handle must be set; either missing throws ApplicationException before
    ''' the server is contacted.
    ''' </summary>
    Public Sub RemoveItem(ByVal monitoredItemServerHandle As Object)
        If m_Subscription Is Nothing Then
            Throw New ApplicationException("OPC group not initialized")
        End If
        If monitoredItemServerHandle Is Nothing Then
            Throw New ApplicationException("OPC group not initialized")
        End If
        Try
            m_Subscription.RemoveMonitoredItem(monitoredItemServerHandle)
        Catch ex As Exception
            m_OPCUAClient.SendError(My.Resources.Resources.OPC_Item_konnte_nicht_entfernt_werden + ": " + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' When called off the UI thread it re-posts itself with BeginInvoke and returns; on the UI
    ''' thread it writes the value into the control according to its type and ignores other types.
    ''' </summary>
    Private Sub OnDataChange(ByVal clientHandle As Object, ByVal value As Opc.Ua.DataValue)
        Try
            If m_form.InvokeRequired Then
                m_form.BeginInvoke(New valueChanged(AddressOf OnDataChange), clientHandle, value)
            Else
                If TypeOf clientHandle Is System.Windows.Forms.Label Then
                    DirectCast(clientHandle, System.Windows.Forms.Label).Text = value.Value
                ElseIf TypeOf clientHandle Is System.Windows.Forms.TextBox Then
                    DirectCast(clientHandle, System.Windows.Forms.TextBox).Text = value.Value
                ElseIf TypeOf clientHandle Is System.Windows.Forms.ToolStripProgressBar Then
                    ' A truthy value sets the bar to 1 and anything else to 0; the button below
                    ' shows the same 1 or 0 as text.
                    DirectCast(clientHandle, System.Windows.Forms.ToolStripProgressBar).Value = IIf(value.Value, 1, 0)
                ElseIf TypeOf clientHandle Is System.Windows.Forms.Button Then
                    DirectCast(clientHandle, System.Windows.Forms.Button).Text = IIf(value.Value, 1, 0)
                End If
            End If
        Catch ex As Exception
            ' Conversion errors, for example a value that cannot become a Boolean, end up here as
            ' an error message.
            m_OPCUAClient.SendError("Error OPC OnDataChange on Object " + clientHandle.ToString + ": " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Synchronous read of one node's value under the same prefix and namespace rules as AddItem;
    ''' it returns Nothing after an error message.
    ''' </summary>
    Public Function ReadValue(ByVal ItemID As String, ByVal format As DataValueV.Format) As Opc.Ua.DataValue Implements IGruppe.ReadValue
        Dim node As Opc.Ua.NodeId
        Dim value As Opc.Ua.DataValue = Nothing
        Dim strItemID = m_Verbindung + ItemID
        node = New Opc.Ua.NodeId(strItemID, m_OPCUAClient.NameSpaceIndex)

        Try
            value = m_OPCUAClient.Session.ReadValue(node)
        Catch ex As Exception
            m_OPCUAClient.SendError("Error OPC ReadValueValue: " + ex.Message)
        End Try

        Return value

    End Function

    ''' <summary>
    ''' Writes one DataValue to the Value attribute of the prefixed node. True only means the Write
    ''' call did not throw; the per-node status codes in results are not checked.
    ''' </summary>
    Public Function WriteValue(ByVal ItemID As String, ByVal format As DataValueV.Format, ByVal value As Opc.Ua.DataValue) As Boolean Implements IGruppe.WriteValue
        Dim strItemID = m_Verbindung + ItemID
        Dim diagnosticInfos As Opc.Ua.DiagnosticInfoCollection = Nothing
        Dim results As Opc.Ua.StatusCodeCollection = Nothing

        Dim WriteValueCol As New Opc.Ua.WriteValueCollection
        Dim writeValueItem As New Opc.Ua.WriteValue()
        writeValueItem.NodeId = New Opc.Ua.NodeId(strItemID, m_OPCUAClient.NameSpaceIndex)
        writeValueItem.AttributeId = Opc.Ua.Attributes.Value
        writeValueItem.Handle = "Value"
        writeValueItem.Value = value
        WriteValueCol.Add(writeValueItem)

        Try
            m_OPCUAClient.Session.Write(Nothing, WriteValueCol, results, diagnosticInfos)
            Return True
        Catch ex As Exception
            m_OPCUAClient.SendError("Error OPC ReadValue: " + ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    '''     Handles a notification which contains updated values for one or more monitored items.
    ''' </summary>
    Private Sub Session_Notification(ByVal session As Opc.Ua.Client.Session, ByVal e As NotificationEventArgs)

        ' Same routing as the client's handler, limited to this group's subscription.
        Dim notificationMessage As Opc.Ua.NotificationMessage = e.NotificationMessage

        If (notificationMessage.NotificationData.Count = 0) Then Return
        ' Every group on the session gets every notification; only its own subscription counts.
        If m_Subscription Is Nothing OrElse e.Subscription IsNot m_Subscription.innerSubscription Then Return

        For Each notification As Opc.Ua.MonitoredItemNotification In notificationMessage.GetDataChanges(False)
            Dim item As Opc.Ua.Client.MonitoredItem = e.Subscription.FindItemByClientHandle(notification.ClientHandle)

            If (item Is Nothing) Then
                ' message already in queue when monitored item deleted - just ignore it.
            Else
                ' each monitored item is configure to store a client handle in the ObjectTag.
                Dim monitoredClientHandle As ClientMonitoredItemData = item.Handle
                ' For items added through the public AddItem, this ends in OnDataChange with the
                ' control as clientHandle.
                monitoredClientHandle.callback(monitoredClientHandle.clientHandle, (notification.Value))

            End If
        Next
    End Sub
End Class
