Imports System.Threading.Tasks
Imports System.Threading
Imports VerbindungAllgemein
Imports Opc.Ua
Imports Opc.Ua.Client
Imports SPSVerbindung
Imports System
Imports System.Collections.Generic
Imports OPCVerbindung

''' <summary>
''' Status strip that owns the plant connection, either directly to the PLC through SPSClient or
''' through an OPC UA server, chosen by m_bSpsDirekt. It shows the on/off state, the livebit, a
''' progress bar that advances on each keep-alive, and a status text. When reconnect is enabled in
''' the SPS settings, it restarts a lost connection after 20 seconds. Init must run before any
''' connect or close, since both paths read the dialogs it stores.
''' </summary>
Public Class VisMasterStatusStrip

    ''' <summary>
    ''' Only VisLabel and VisMeldungen entries are used: on each connect they register with the
    ''' matching group, and entries of other types are skipped.
    ''' </summary>
    Private m_Itemlist As List(Of Object) = New List(Of Object)
    Private m_thread As System.Threading.Tasks.Task = Nothing
    Private tokenSource As CancellationTokenSource
    Private m_opcEinstellungen As DialogFindOPCServer
    Private WithEvents m_OPCClient As OPCUAClient = New OPCUAClient()
    Private WithEvents gruppeLivebitOPC As OPCUAGruppe
    Private WithEvents gruppeVisLabelOPC As OPCUAGruppeVisLabel
    Private WithEvents gruppeVisMeldungenOPC As OPCUAGruppeVisMeldungen
    Private m_spsEinstellungen As DialogEinstellungenSPS
    Private WithEvents m_SPSClient As SPSClient = Nothing
    Private WithEvents gruppeLivebitSPS As SPSGruppe
    Private WithEvents gruppeVisLabelSPS As SPSGruppeVisLabel
    Private WithEvents gruppeVisMeldungenSPS As SPSGruppeVisMeldungen
    Private m_bSpsDirekt As Boolean
    ''' <summary>
    ''' For OPC this turns True as soon as the worker task is started, before the server answers,
    ''' and the worker sets it back to False if connecting fails. For SPS it turns True only after
    ''' Connect succeeds.
    ''' </summary>
    Private m_connected As Boolean = False
    ''' <summary>
    ''' Livebit watchdog state. The actual value follows btLivebit's text, and the last value is
    ''' what the watchdog saw at its previous change. m_nLivebitTimeLast counts keep-alive ticks
    ''' without a change, compared against m_nLivebitTimeMax.
    ''' </summary>
    Private m_bLivebitActValue As Boolean = False
    Private m_bLivebitLastValue As Boolean = False
    Private m_nLivebitTimeMax As Integer
    Private m_nLivebitTimeLast As Integer
    ''' <summary>
    ''' Set when a lost link is detected or a restart is scheduled; a TimerNeustart tick reconnects
    ''' only while it is set.
    ''' </summary>
    Private m_bVerbindungUnterbrochen As Boolean = False
    ''' <summary>
    ''' True from a close request until OPC_Closed or SPS_Closed has finished teardown. While it is
    ''' set, both connect methods do nothing and the watchdog reports no interruption.
    ''' </summary>
    Private m_bVerbindungAbbauen As Boolean = False

    Public Event AnlageOnStartOPC(sender As Object, e As StatusAnlageEventArgs)
    Public Event AnlageOnStartSPS(sender As Object, e As StatusAnlageEventArgs)
    Public Event AnlageStoppedSPS(sender As Object, e As StatusAnlageEventArgs)
    Public Event AnlageStoppedOPC(sender As Object, e As StatusAnlageEventArgs)
    Public Event AnlageStatusGestoppt(sender As Object, e As StatusAnlageEventArgs)
    Public Event AnlageStatusGestartet(sender As Object, e As StatusAnlageEventArgs)
    Public Event AnlageStatusGeaendert(sender As Object, e As StatusAnlageEventArgs)
    Public Event Sekundenimpuls(sender As Object, e As SekundenimpulsEventArgs)
    Public Event ResetStatistik(sender As Object, e As EventArgs)
    Public Event Intervall(sender As Object, e As EventArgs)

    ''' <summary>
    ''' Reconnect timer; as a Windows Forms timer it ticks on the UI thread, so Reconnect needs no
    ''' marshalling.
    ''' </summary>
    Private WithEvents TimerNeustart As New System.Windows.Forms.Timer()
    Private m_Hauptfenster As FormLogger

    ''' <summary>
    ''' Builds the four strip items in order: the on/off button, a disabled livebit button showing
    ''' "0", the progress bar, and the status label starting as "Offline". Plain buttons are wrapped
    ''' in ToolStripControlHost because a ToolStrip holds only ToolStripItems.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ButtonEinAus = New System.Windows.Forms.Button
        ButtonEinAus.Name = "ButtonEinAus"
        ButtonEinAus.Size = New System.Drawing.Size(50, 16)
        ButtonEinAus.Text = My.Resources.Verbindung_Ein_Aus()
        Me.Items.Add(New System.Windows.Forms.ToolStripControlHost(ButtonEinAus))

        btLivebit = New System.Windows.Forms.Button
        btLivebit.Name = "btLifebit"
        btLivebit.Size = New System.Drawing.Size(20, 16)
        btLivebit.Enabled = False
        btLivebit.Text = "0"
        Me.Items.Add(New System.Windows.Forms.ToolStripControlHost(btLivebit))

        ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        ToolStripProgressBar1.ForeColor = Color.Green
        ToolStripProgressBar1.MarqueeAnimationSpeed = 0
        ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        ToolStripProgressBar1.Size = New System.Drawing.Size(50, 16)
        Me.Items.Add(ToolStripProgressBar1)

        lbStatustext = New System.Windows.Forms.ToolStripStatusLabel
        lbStatustext.Name = "lbStatustext"
        lbStatustext.TextAlign = ContentAlignment.MiddleLeft
        lbStatustext.Size = New System.Drawing.Size(43, 16)
        lbStatustext.Text = "Offline"
        Me.Items.Add(lbStatustext)
    End Sub 'New

    Public Sub SetSPSDirect(spsDirekt As Boolean)
        m_bSpsDirekt = spsDirekt
    End Sub

    Public Function isSPSDirect() As Boolean
        Return m_bSpsDirekt
    End Function

    Public Function GetOPCClient() As OPCUAClient
        Return m_OPCClient
    End Function

    Public Function GetSPSClient() As SPSClient
        Return m_SPSClient
    End Function

    Public Function IsUnterbrochen() As Boolean
        Return m_bVerbindungUnterbrochen
    End Function

    ''' <summary>
    ''' Stores the main window and both settings dialogs, and routes OPC client messages to the main
    ''' window. Returns Me so the call can be chained on construction.
    ''' </summary>
    Public Function Init(ByRef cForm As FormLogger, ByRef opcEinstellungen As DialogFindOPCServer, ByRef spsEinstellungen As DialogEinstellungenSPS, bSPSDirekt As Boolean) As VisMasterStatusStrip
        m_Hauptfenster = cForm
        m_opcEinstellungen = opcEinstellungen
        m_spsEinstellungen = spsEinstellungen
        m_bSpsDirekt = bSPSDirekt

        AddHandler m_OPCClient.NewMessage, AddressOf m_Hauptfenster.NewMessage
        btLivebit.Visible = m_spsEinstellungen.p_bLivebit
        Return Me
    End Function

    ''' <summary>
    ''' Toggle used by the button: it clears any pending interruption, flips the state and returns
    ''' the resulting m_connected. For OPC this is True even while the server connection is still
    ''' being attempted on the worker task.
    ''' </summary>
    Public Function AnlageEinAus() As Boolean
        m_bVerbindungUnterbrochen = False
        AnlageEinAus(Not m_connected)
        Return m_connected
    End Function

    ''' <summary>
    ''' Performs the connect or close for the chosen path, then sets the button colour and raises
    ''' the started or stopped event. AnlageStatusGeaendert follows in every case.
    ''' </summary>
    Public Sub AnlageEinAus(befehl As Boolean, Optional restart As Boolean = False)
        If befehl = True Then
            If m_bSpsDirekt = True Then
                SPS_Connect()
            Else
                OPC_Connect()
            End If
        ElseIf m_bSpsDirekt = True Then
            SPS_Close()
        Else
            OPC_Close()
        End If

        Dim args As New StatusAnlageEventArgs(m_connected, m_bVerbindungUnterbrochen)
        If (m_connected = True) Then
            ButtonEinAus.BackColor = Color.Green
            RaiseEvent AnlageStatusGestartet(Me, args)
            TimerNeustart.Enabled = False
            m_bVerbindungUnterbrochen = False
        Else
            ButtonEinAus.BackColor = Color.LightGray
            RaiseEvent AnlageStatusGestoppt(Me, args)
            ' A restart is scheduled only when reconnect is enabled and either a loss was flagged
            ' or the caller asked for a restart. Example: a failed reconnect arrives with restart
            ' True and the flag already cleared by Reconnect, so the flag is set again here and
            ' the timer rearmed, retrying every 20 s. A manual SPS connect that fails passes
            ' neither, so no retry follows; an OPC failure comes back through KeineVerbindung with
            ' restart True.
            If (m_bVerbindungUnterbrochen Or restart) And m_spsEinstellungen.p_bReconnect Then
                TimerNeustart.Enabled = True
                TimerNeustart.Interval = 20000
                If restart And Not m_bVerbindungUnterbrochen Then
                    m_bVerbindungUnterbrochen = True
                    m_Hauptfenster.AddMessage(My.Resources.Erneuter_Verbindungsversuch_in_20_sek())
                End If
            End If
        End If
        RaiseEvent AnlageStatusGeaendert(Me, args)
        btLivebit.Visible = m_spsEinstellungen.p_bLivebit
    End Sub

    Public Function IsAnlageEin() As Boolean
        Return m_connected
    End Function

    ''' <summary>
    ''' Manual toggling stops a pending restart and clears the interruption, so the timer cannot
    ''' reconnect after the user has switched.
    ''' </summary>
    Private Sub ButtonEinAus_Click(sender As Object, e As EventArgs) Handles ButtonEinAus.Click
        TimerNeustart.Enabled = False

        m_bVerbindungUnterbrochen = False
        AnlageEinAus()
    End Sub

    Private Delegate Sub DelegateKeineVerbindung()
    ''' <summary>
    ''' Called from the OPC worker task when the server cannot be reached. The state change runs on
    ''' the UI thread because it touches controls and the timer. With restart True it schedules a
    ''' retry when reconnect is enabled.
    ''' </summary>
    Private Sub KeineVerbindung()
        If InvokeRequired Then
            Invoke(New DelegateKeineVerbindung(AddressOf KeineVerbindung))
        Else
            AnlageEinAus(False, True)
        End If
    End Sub

    ''' <summary>
    ''' Acts once per arming: the timer is stopped first, and the flag is cleared before
    ''' reconnecting so that AnlageEinAus can set it again if this attempt fails.
    ''' </summary>
    Private Sub Reconnect(sender As Object, e As EventArgs) Handles TimerNeustart.Tick
        TimerNeustart.Enabled = False
        If m_bVerbindungUnterbrochen Then
            m_bVerbindungUnterbrochen = False
            AnlageEinAus(True, True)
        End If
    End Sub

    Private Delegate Sub Delegate_LivebitChange(sender As Object, e As EventArgs)
    ''' <summary>
    ''' Any livebit text other than "0" counts as True. MessageStatus writes "0" when going offline,
    ''' which lands here and resets the value to False.
    ''' </summary>
    Private Sub LivebitChange(sender As Object, e As EventArgs) Handles btLivebit.TextChanged
        If InvokeRequired Then
            Invoke(New Delegate_LivebitChange(AddressOf LivebitChange), sender, e)
        Else
            If btLivebit.Text <> "0" Then
                btLivebit.BackColor = Color.Green
                m_bLivebitActValue = True
            Else

                btLivebit.BackColor = Color.Gray
                m_bLivebitActValue = False
            End If
        End If
    End Sub

    'OPC
    Private Sub OPC_Connect()
        ' Ignored while already connected or while a previous close has not finished teardown.
        If (m_connected = False) And (m_bVerbindungAbbauen = False) Then
            MessageStatus(My.Resources.Verbinden_)
            m_Hauptfenster.AddMessage(My.Resources.Verbindung_aufbauen_zu() + " " + m_opcEinstellungen.p_strOPCServerPC)

            m_nLivebitTimeLast = 0
            ' Watchdog limit in keep-alive ticks, by integer division. Timeout 5000 and interval
            ' 1000 give 5, so the sixth unchanged tick marks the link as lost. An interval of 0 or
            ' less uses the timeout itself as the tick count.
            If (m_spsEinstellungen.p_nSPSIntervall > 0) Then
                m_nLivebitTimeMax = (m_spsEinstellungen.p_nSPSTimeout) \ (m_spsEinstellungen.p_nSPSIntervall)
            Else
                m_nLivebitTimeMax = m_spsEinstellungen.p_nSPSTimeout
            End If

            ' A new token source per connection; OPC_Close cancels it to end the worker loop.
            tokenSource = New CancellationTokenSource()
            m_thread = System.Threading.Tasks.Task.Factory.StartNew(Sub() WorkingThread(tokenSource), tokenSource)

            ' Set before the worker knows whether the server answers, so the strip shows connected
            ' at once; the failure path resets it in WorkingThread.
            m_connected = True
        End If
    End Sub

    ''' <summary>
    ''' Body of the OPC connection, run on a thread-pool task. It connects, builds the livebit,
    ''' label and message groups, registers the items, then idles until cancelled and tears
    ''' everything down itself. Events raised and group calls made here run on this worker thread,
    ''' not the UI thread.
    ''' </summary>
    Private Sub WorkingThread(ByVal cts As CancellationTokenSource)
        Dim ct As CancellationToken = cts.Token
        ' AndAlso makes the namespace step run only after a successful connect; either failure
        ' takes the Else path.
        If m_OPCClient.Connect(m_opcEinstellungen.p_strOPCServerPC) = True _
                AndAlso m_OPCClient.SetNamespace(m_opcEinstellungen.p_strOPCNamespace) = True Then

            ' Session keep-alives drive the livebit watchdog and the progress bar; the handler is
            ' removed again before disconnecting.
            AddHandler m_OPCClient.Session.KeepAlive, AddressOf Session_KeepAlive

            gruppeLivebitOPC = New OPCUAGruppe(m_OPCClient)
            gruppeLivebitOPC.Init("Livebit", m_opcEinstellungen.p_strSPSVerbindung, m_Hauptfenster, 100, 0)
            If m_spsEinstellungen.p_bLivebit = True Then
                gruppeLivebitOPC.AddItem(m_spsEinstellungen.p_strLivebitAdress, btLivebit)
            End If

            gruppeVisLabelOPC = New OPCUAGruppeVisLabel(m_OPCClient)
            gruppeVisLabelOPC.Init("VisLabel", m_opcEinstellungen.p_strSPSVerbindung, m_Hauptfenster, 100, 0)

            gruppeVisMeldungenOPC = New OPCUAGruppeVisMeldungen(m_OPCClient)
            gruppeVisMeldungenOPC.Init("Meldungen", m_opcEinstellungen.p_strSPSVerbindung, m_Hauptfenster, 100, 0)

            Dim args As New StatusAnlageEventArgs(m_connected, m_bVerbindungUnterbrochen)
            RaiseEvent AnlageOnStartOPC(Me, args)

            For Each item As Object In m_Itemlist
                If TypeOf item Is VisLabel Then
                    CType(item, VisLabel).AddOPCItem(gruppeVisLabelOPC)
                ElseIf TypeOf item Is VisMeldungen Then
                    CType(item, VisMeldungen).AddOPCItem(gruppeVisMeldungenOPC)
                End If
            Next
            ' If a close was requested while connecting, the status text set by OPC_Close is left
            ' as it is.
            If m_bVerbindungAbbauen = False Then
                MessageStatus(My.Resources.Online())
                m_Hauptfenster.AddMessage(My.Resources.Verbindung_zu_OPC_Server_hergestellt())
            End If

            ' Each pass sleeps 100 ms, and the message group is read once count passes 6000. That
            ' is every 6002nd pass, about every ten minutes. Cancellation is checked only after
            ' the sleep, so a close takes effect only after up to one pass plus any read.
            Dim count As Integer
            count = 0
            Do
                If count > 6000 Then
                    gruppeVisMeldungenOPC.ReadItems()
                    count = 0
                Else
                    count += 1
                End If
                Thread.Sleep(100)
            Loop While ct.IsCancellationRequested = False

            ' Teardown happens here on the worker rather than in OPC_Close, so it runs only after
            ' the loop has stopped using the groups.
            RemoveHandler m_OPCClient.Session.KeepAlive, AddressOf Session_KeepAlive
            m_OPCClient.Disconnect()

            OPC_Closed()
        Else
            MessageStatus(My.Resources.Offline, True)
            m_Hauptfenster.AddError(My.Resources.Verbindung_OPC_Server_konnte_nicht_hergestellt_werden())
            ' Reset here because OPC_Connect had already set it to True.
            m_connected = False
            KeineVerbindung()
        End If

    End Sub

    ''' <summary>
    ''' Only requests the stop: the token is cancelled, and m_bVerbindungAbbauen blocks new connects
    ''' until the worker reaches OPC_Closed.
    ''' </summary>
    Private Sub OPC_Close()
        If m_connected = True Then
            MessageStatus(My.Resources.Verbindung_trennen())
            m_Hauptfenster.AddMessage(My.Resources.Verbindung_wird_getrennt())
            m_bVerbindungAbbauen = True
            m_connected = False

            tokenSource.Cancel()
        End If
    End Sub

    ''' <summary>
    ''' Final teardown of an OPC connection, called from the worker after disconnect. The stopped
    ''' event is raised on that thread, while MessageStatus marshals itself to the UI. Clearing
    ''' m_bVerbindungAbbauen here is what allows the next connect.
    ''' </summary>
    Public Sub OPC_Closed()
        gruppeLivebitOPC.RemoveGroup()
        gruppeVisLabelOPC.RemoveGroup()
        gruppeVisMeldungenOPC.RemoveGroup()

        Dim args As New StatusAnlageEventArgs(m_connected, m_bVerbindungUnterbrochen)
        RaiseEvent AnlageStoppedOPC(Me, args)

        MessageStatus(My.Resources.Offline(), True)
        m_Hauptfenster.AddMessage(My.Resources.Verbindung_beendet())
        m_bVerbindungAbbauen = False
        ' The retry message appears only when a lost link caused the close and reconnect is
        ' enabled; the timer itself is armed by AnlageEinAus.
        If (m_bVerbindungUnterbrochen And m_spsEinstellungen.p_bReconnect) Then
            m_Hauptfenster.AddMessage(My.Resources.Erneuter_Verbindungsversuch_in_20_sek())
        End If
    End Sub

    Public Sub CertificateEvent(validator As CertificateValidator, e As CertificateValidationEventArgs) Handles m_OPCClient.CertificateEvent
        ' A certificate that the validator does not trust is refused.
        e.Accept = False
    End Sub

    ''' <summary>
    ''' Watchdog and activity indicator for OPC, marshalled to the UI thread. Each keep-alive with
    ''' an unchanged livebit counts one tick, and any change resets the count. Once the limit is
    ''' exceeded, the flag is set and the same call closes the connection with restart, which arms
    ''' the timer when reconnect is enabled.
    ''' </summary>
    Private Sub Session_KeepAlive(clientSession As Session, e As KeepAliveEventArgs)
        If InvokeRequired Then
            Invoke(New KeepAliveEventHandler(AddressOf Session_KeepAlive), clientSession, e)
        Else
            If m_spsEinstellungen.p_bLivebit = True Then
                If (m_bLivebitActValue = m_bLivebitLastValue) And (m_bVerbindungUnterbrochen = False) Then
                    m_nLivebitTimeLast += 1
                    If m_nLivebitTimeLast > m_nLivebitTimeMax AndAlso m_bVerbindungAbbauen = False Then
                        m_bVerbindungUnterbrochen = True
                        m_Hauptfenster.AddError(My.Resources.Verbindung_unterbrochen())
                    End If
                Else
                    m_bLivebitLastValue = m_bLivebitActValue
                    m_nLivebitTimeLast = 0
                End If
            End If

            ' While no loss is flagged, or when the livebit check is off, the bar climbs by 10 and
            ' wraps: 90 becomes 100, and the next tick sets 0.
            If (m_spsEinstellungen.p_bLivebit <> True) Or m_bVerbindungUnterbrochen = False Then
                If (ToolStripProgressBar1.Value < 100) Then
                    ToolStripProgressBar1.Value += 10
                Else
                    ToolStripProgressBar1.Value = 0
                End If
            Else
                MessageStatus(My.Resources.Verbindung_unterbrochen(), False)
                AnlageEinAus(False, True)
            End If

        End If
    End Sub

    'SPS
    Private Sub SPS_Connect()
        ' Same guard as OPC_Connect, but here the whole connect runs synchronously on the calling
        ' thread.
        If (m_connected = False) And (m_bVerbindungAbbauen = False) Then
            ' The client is created once and reused for later connects, so its message handler is
            ' attached only once.
            If m_SPSClient Is Nothing Then
                m_SPSClient = New SPSClient(m_spsEinstellungen)
                AddHandler m_SPSClient.NewMessage, AddressOf OnNewMessage
            End If
            MessageStatus(My.Resources.Verbinden_())

            ' Unlike the OPC path, the groups are built and the items registered before
            ' connecting, and removed again if the connect fails.
            gruppeLivebitSPS = New SPSGruppe(m_SPSClient)
            gruppeLivebitSPS.Init("Livebit", m_Hauptfenster)
            If m_spsEinstellungen.p_bLivebit = True Then
                gruppeLivebitSPS.AddItemStandard(m_spsEinstellungen.p_strLivebitAdress, DataValueV.Format.string, btLivebit)
            End If

            m_nLivebitTimeLast = 0
            If (m_spsEinstellungen.p_nSPSIntervall > 0) Then
                m_nLivebitTimeMax = (m_spsEinstellungen.p_nSPSTimeout) \ (m_spsEinstellungen.p_nSPSIntervall)
            Else
                m_nLivebitTimeMax = m_spsEinstellungen.p_nSPSTimeout
            End If

            gruppeVisLabelSPS = New SPSGruppeVisLabel(m_SPSClient)
            gruppeVisLabelSPS.Init("VisLabel", m_Hauptfenster)

            gruppeVisMeldungenSPS = New SPSGruppeVisMeldungen(m_SPSClient)
            gruppeVisMeldungenSPS.Init("VisMeldungen", m_Hauptfenster)

            ' Raised before Connect, so these arguments carry m_connected as False.
            Dim args As New StatusAnlageEventArgs(m_connected, m_bVerbindungUnterbrochen)
            RaiseEvent AnlageOnStartSPS(Me, args)

            For Each item As Object In m_Itemlist
                If TypeOf item Is VisLabel Then
                    CType(item, VisLabel).AddSPSItem(gruppeVisLabelSPS)
                End If
                If TypeOf item Is VisMeldungen Then
                    CType(item, VisMeldungen).AddSPSItem(gruppeVisMeldungenSPS)
                End If
            Next

            If m_SPSClient.Connect = True Then
                ' Intervall events from the client drive SPS_KeepAlive; SPS_Close removes this
                ' handler before disconnecting.
                AddHandler m_SPSClient.Intervall, AddressOf SPS_KeepAlive
                MessageStatus(My.Resources.Online(), False)
                m_Hauptfenster.AddMessage(My.Resources.Verbindung_zu_SPS_hergestellt)
                m_connected = True
            Else
                ' m_connected stays False, so AnlageEinAus reports the stop and, when restart was
                ' requested, schedules the next try.
                gruppeLivebitSPS.RemoveGroup()
                gruppeVisLabelSPS.RemoveGroup()
                gruppeVisMeldungenSPS.RemoveGroup()

                Dim argsStopped As New StatusAnlageEventArgs(m_connected, m_bVerbindungUnterbrochen)
                RaiseEvent AnlageStoppedSPS(Me, argsStopped)

                MessageStatus(My.Resources.Offline, True)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Removes the keep-alive handler first, so no watchdog tick runs during disconnect.
    ''' SPS_Closed, handed to Disconnect, is what clears m_bVerbindungAbbauen; until it runs,
    ''' SPS_Connect does nothing.
    ''' </summary>
    Private Sub SPS_Close()
        If m_connected = True Then
            MessageStatus(My.Resources.Verbindung_trennen())
            m_Hauptfenster.AddMessage(My.Resources.Verbindung_wird_getrennt())
            m_bVerbindungAbbauen = True
            m_connected = False

            RemoveHandler m_SPSClient.Intervall, AddressOf SPS_KeepAlive
            m_SPSClient.Disconnect(AddressOf SPS_Closed)
        End If
    End Sub

    ''' <summary>
    ''' Counterpart of OPC_Closed for the PLC path: removes the groups, raises the stopped event,
    ''' shows Offline and allows the next connect.
    ''' </summary>
    Public Sub SPS_Closed()
        gruppeLivebitSPS.RemoveGroup()
        gruppeVisLabelSPS.RemoveGroup()
        gruppeVisMeldungenSPS.RemoveGroup()

        Dim args As New StatusAnlageEventArgs(m_connected, m_bVerbindungUnterbrochen)
        RaiseEvent AnlageStoppedSPS(Me, args)

        MessageStatus(My.Resources.Offline(), True)
        m_Hauptfenster.AddMessage(My.Resources.Verbindung_beendet())
        m_bVerbindungAbbauen = False
        If (m_bVerbindungUnterbrochen And m_spsEinstellungen.p_bReconnect) Then
            m_Hauptfenster.AddMessage(My.Resources.Erneuter_Verbindungsversuch_in_20_sek())
        End If
    End Sub

    Private Delegate Sub DelegateMessageStatus(text As String, offline As Boolean)
    ''' <summary>
    ''' Callable from any thread: it re-invokes itself on the UI thread. Going offline also resets
    ''' the bar and writes "0" to the livebit button, which LivebitChange turns into a gray, False
    ''' livebit.
    ''' </summary>
    Private Sub MessageStatus(text As String, Optional offline As Boolean = False)
        If InvokeRequired Then
            Invoke(New DelegateMessageStatus(AddressOf MessageStatus), text, offline)
        Else
            lbStatustext.Text = text
            If offline = True Then
                ToolStripProgressBar1.Value = 0
                btLivebit.Text = "0"
            End If
        End If
    End Sub

    Private Delegate Sub DelegateSPS_KeepAlive(sender As Object, e As EventArgs)
    ''' <summary>
    ''' Per-interval check for the direct PLC link, marshalled to the UI thread. Two sources can
    ''' flag a loss: the livebit watchdog, counting as in Session_KeepAlive, and the client's
    ''' AnfordAbbrechen result. Each loss is reported once, because both checks require the flag to
    ''' be clear.
    ''' </summary>
    Private Sub SPS_KeepAlive(sender As Object, e As EventArgs)
        If InvokeRequired Then
            Invoke(New DelegateSPS_KeepAlive(AddressOf SPS_KeepAlive), sender, e)
        Else
            If m_spsEinstellungen.p_bLivebit Then
                If (m_bLivebitActValue = m_bLivebitLastValue) And (m_bVerbindungUnterbrochen = False) Then
                    m_nLivebitTimeLast += 1
                    If m_nLivebitTimeLast > m_nLivebitTimeMax AndAlso m_bVerbindungAbbauen = False Then
                        m_bVerbindungUnterbrochen = True
                        m_Hauptfenster.AddError(My.Resources.Verbindung_unterbrochen_Kein_Lebensbit_empfangen())
                    End If
                Else
                    m_bLivebitLastValue = m_bLivebitActValue
                    m_nLivebitTimeLast = 0
                End If
            End If

            If m_SPSClient.AnfordAbbrechen() And (m_bVerbindungUnterbrochen = False) And (m_bVerbindungAbbauen = False) Then
                m_bVerbindungUnterbrochen = True
                m_Hauptfenster.AddError(My.Resources.Verbindung_unterbrochen())
            End If

            ' Closing with restart sets m_bVerbindungAbbauen through SPS_Close, so the progress
            ' step below is skipped on this tick.
            If m_bVerbindungUnterbrochen And
                    (m_bVerbindungAbbauen = False) Then
                MessageStatus(My.Resources.Verbindung_unterbrochen)
                AnlageEinAus(False, True)
            End If

            If (m_bVerbindungUnterbrochen = False) And
                    (m_bVerbindungAbbauen = False) Then
                ' Wraps before stepping, so the bar restarts from its minimum instead of staying
                ' at the maximum.
                If ToolStripProgressBar1.Value = ToolStripProgressBar1.Maximum Then
                    ToolStripProgressBar1.Value = ToolStripProgressBar1.Minimum
                End If
                ToolStripProgressBar1.PerformStep()
            End If

            ' Forwarded on every tick while the handler is attached, including the tick that
            ' starts a close.
            RaiseEvent Intervall(Me, New EventArgs())
        End If
    End Sub


    ''' <summary>
    ''' Passes client messages with their type to the main window; unlike the other handlers here it
    ''' does not marshal to the UI thread.
    ''' </summary>
    Private Sub OnNewMessage(Sender As Object, e As TextMessageEventArgs)
        m_Hauptfenster.Add(e.message, e.typ)
    End Sub

End Class
