' Main window of a data logger. It reads values from a PLC or an OPC UA server through VisMaster,
' records them per Logzeile into the T_Logger table through Entity Framework, and draws them in a
' chart whose visible window either follows real time or moves through stored history.
' Configuration files are read and written by EinstellungParameter, whose serialize events add the
' Logzeile list; KonfigurationVerteilen and KonfigurationSammeln keep the connection dialogs in
' step with it. Recording runs either continuously or trigger-armed, and in the armed mode stored
' values outside the pre-run and trigger windows are deleted again. A TCP listener hands the
' current values to clients as XML, and the table can be exported to XML and imported back; every
' status text ends in a capped ListView log.
Imports System.Threading
Imports System.Globalization
Imports System.ComponentModel
Imports System.Data.SqlServerCe
Imports System.Data.Entity
Imports System.Net
Imports System.Net.Sockets
Imports System.Deployment.Application
Imports System.Windows.Forms

Imports OPCVerbindung
Imports SPSVerbindung


Public Class FormLogger
    ''' <summary>
    ''' Path of the current configuration file; empty means no file yet. It is public so a caller
    ''' can set it before the form is shown, and KonfigurationSpeichern switches to Save As while it
    ''' is blank.
    ''' </summary>
    Public m_ConfigFileName As String

    ''' <summary>
    ''' Both dialog objects live as long as the form, and their properties are the working copy of
    ''' the connection settings between KonfigurationVerteilen and KonfigurationSammeln.
    ''' </summary>
    Public m_opcEinstellungen As OPCVerbindung.DialogFindOPCServer
    Public m_spsEinstellungen As SPSVerbindung.DialogEinstellungenSPS

    ''' <summary>
    ''' Entity Framework context created in FormLogger_Load; every DB helper below except import and
    ''' export queries the table through this one instance.
    ''' </summary>
    Private m_Context As ModelSPSCon1

    Private m_DBConnectionStringAktuell As String

    ''' <summary>
    ''' Declared WithEvents so that replacing the object, as the New menu does, rebinds the
    ''' SerializeMoreXML and DeserializeMoreXML handlers to the new instance.
    ''' </summary>
    Private WithEvents m_parameter As EinstellungParameter

    ''' <summary>
    ''' Drives TimerDB_Tick; it is enabled only while recording, with an interval of 100 ms set in
    ''' AufzeichnungStart.
    ''' </summary>
    Private WithEvents m_timerEchtzeit As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Set by every dialog that changes settings; KonfigurationSpeichern returns at once while it
    ''' is False and clears it after a successful save or a "No" answer.
    ''' </summary>
    Private m_bSaveNeed As Boolean = False

    ''' <summary>
    ''' At most one of these groups is in use at a time; they are created when the plant starts and
    ''' removed and set to Nothing when it stops.
    ''' </summary>
    Private m_GruppeSPS As SPSGruppeVisValue = Nothing
    Private m_GruppeOPC As OPCUAGruppeVisValue = Nothing

    ''' <summary>
    ''' Oldest and newest timestamps in T_Logger, refreshed by Build, by the navigation buttons and
    ''' after a recording stops; they bound every scroll step.
    ''' </summary>
    Private m_dteMinDB As Date
    Private m_dteMaxDB As Date
    ''' <summary>
    ''' Time range currently loaded from the database into the Logzeile series; UpdateChart reloads
    ''' only when the view plus one hour of margin leaves this range.
    ''' </summary>
    Private m_dteMinChart As Date
    Private m_dteMaxChart As Date

    ''' <summary>
    ''' Visible time window; its length is always GetViewTimeSpan seconds, and UpdateChart derives
    ''' the minimum from the maximum.
    ''' </summary>
    Private m_dteMinView As Date
    Private m_dteMaxView As Date

    ' Echtzeit
    Private m_bEchtzeit As Boolean = False
    ''' <summary>
    ''' Remembers whether real-time view was last selected, so AufzeichnungStart can restore
    ''' m_bEchtzeit after a stop; the navigation buttons clear it.
    ''' </summary>
    Private m_bZuletztEchtzeit As Boolean = True
    ''' <summary>
    ''' True between the plant-started and plant-stopped events of VisMaster; AufzeichnungStart adds
    ''' items only while it is set.
    ''' </summary>
    Private m_bOnline As Boolean = False
    ''' <summary>
    ''' True while items are registered and values are being recorded; most menu and button handlers
    ''' branch on it.
    ''' </summary>
    Private m_bAufzeichnen As Boolean = False

    ''' <summary>
    ''' Every configured Logzeile, active or not; this list is serialized to the configuration file
    ''' and edited through DialogLogger.
    ''' </summary>
    Public m_Logs As New BindingList(Of Logzeile)

    ''' <summary>
    ''' Active entries of m_Logs that passed Check, in chart order; the first entry supplies the
    ''' cursor time and the last owns the X axis.
    ''' </summary>
    Public WithEvents m_LogsView As New BindingList(Of Logzeile)


    ''' <summary>
    ''' Record limit for the initial chart range in Build; the chart starts at the date of the
    ''' 30000th newest stored value.
    ''' </summary>
    Private Const m_MAX As Integer = 30000

    ''' <summary>
    ''' Stays False until FormLogger_Shown finishes, and the zoom buttons clear it briefly, so
    ''' range-control events during setup do not reload the chart.
    ''' </summary>
    Private m_bInit As Boolean = False

    Sub New()
        ' The UI culture must be set before InitializeComponent so that localized form resources
        ' are picked up; any other setting value keeps the system culture.
        If My.Settings.Sprache = "en" Then
            Thread.CurrentThread.CurrentUICulture = New CultureInfo("en")
        ElseIf My.Settings.Sprache = "de" Then
            Thread.CurrentThread.CurrentUICulture = New CultureInfo("de")
        End If

        ' The dialogs and the parameter object exist before InitializeComponent, so no
        ' designer-triggered event can meet Nothing here.
        m_spsEinstellungen = New SPSVerbindung.DialogEinstellungenSPS()
        m_opcEinstellungen = New OPCVerbindung.DialogFindOPCServer()
        m_parameter = New EinstellungParameter

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    Private Sub FormLogger_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Starting both view and chart end at now places the first Build near the present when no
        ' stored range applies.
        m_dteMaxView = Now
        m_dteMaxChart = Now

        ' Each unit's value is its length in seconds, and GetViewTimeSpan multiplies it by the
        ' range value; for example 60 with "min" gives 3600 s.
        Dim lstZeitbereich As New List(Of Object)
        lstZeitbereich.Add(New With {.Text = "s", .Value = 1})
        lstZeitbereich.Add(New With {.Text = "min", .Value = 60})
        lstZeitbereich.Add(New With {.Text = "h", .Value = 60 * 60})

        With cbZeitbereich
            .DisplayMember = "Text"
            .ValueMember = "Value"
            .DataSource = lstZeitbereich
            .SelectedValue = 1
        End With

        ' Default window is 60 units of seconds, that is one minute.
        tbBereich.Value = 60

        m_Context = New ModelSPSCon1()

        ' The flag is forced to True before VisMaster.Init, so the result of IsSPSDirect does not
        ' reach the call.
        Dim bSPSschonImKonfiguriert As Boolean = m_spsEinstellungen.IsSPSDirect()
        bSPSschonImKonfiguriert = True
        VisMaster.Init(Me, m_opcEinstellungen, m_spsEinstellungen, bSPSschonImKonfiguriert)

        ' These events switch the value groups and the recording state when the connection starts,
        ' stops or changes; they are attached once per form load.
        AddHandler VisMaster.AnlageOnStartOPC, AddressOf OnAnlageOnStartOPC
        AddHandler VisMaster.AnlageOnStartSPS, AddressOf OnAnlageOnStartSPS

        AddHandler VisMaster.AnlageStoppedOPC, AddressOf OnAnlageStoppedOPC
        AddHandler VisMaster.AnlageStoppedSPS, AddressOf OnAnlageStoppedSPS

        AddHandler VisMaster.AnlageStatusGestartet, AddressOf OnAnlageStatusGestartet
        AddHandler VisMaster.AnlageStatusGestoppt, AddressOf OnAnlageStatusGestoppt
        AddHandler VisMaster.AnlageStatusGeaendert, AddressOf OnAnlageStatusGeandert

        AddMessage(My.Resources.Anwendung_gestartet)

    End Sub


    Private Sub FormLogger_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' A file name set by the caller wins; otherwise the most recent entry of the stored file
        ' list is reopened.
        If String.IsNullOrWhiteSpace(m_ConfigFileName) Then
            m_ConfigFileName = RecentFileCurrent()
        End If

        If Not String.IsNullOrWhiteSpace(m_ConfigFileName) Then
            ' A file that fails to load is dropped from the recent list, and the dialogs get the
            ' default parameters instead of the loaded ones.
            If Not KonfigurationLaden(m_ConfigFileName) Then
                RecentFileRemove(m_ConfigFileName)
                m_ConfigFileName = ""

                KonfigurationVerteilen()
            End If
        Else
            KonfigurationVerteilen()
        End If

        ' The menu is built after the load attempt so that it reflects any add or remove done by
        ' KonfigurationLaden.
        RecentFileLoad()
        RecentFileBuildMenu()

        ' On first start the warning dialog must be accepted; any other result closes the form,
        ' and the flag stays set for the next launch.
        If My.Settings.ErsterStart Then
            Dim frm As New DialogWarnung
            If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                My.Settings.ErsterStart = False
            Else
                Close()
            End If
        End If

        ' From here on changes to the range controls redraw the chart.
        m_bInit = True

        If m_parameter.ServerEnable Then
            StartServer()
        End If
    End Sub


    Private Sub FormLogger_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Plant, trigger and server are stopped before the save question; if the user cancels that
        ' question the form stays open but disconnected.
        VisMaster.AnlageEinAus(False, False)
        EndTrigger()
        StoppServer()

        ' Close is cancelled when the save is cancelled or fails, so unsaved settings are never
        ' lost silently.
        e.Cancel = Not KonfigurationSpeichern(m_ConfigFileName, True)
    End Sub

    Private Sub NeuToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NeuToolStripMenuItem.Click
        ' Only after the old configuration is saved or discarded is everything reset to a fresh
        ' parameter set and an empty chart.
        If KonfigurationSpeichern(m_ConfigFileName, True) Then
            VisMaster.AnlageEinAus(False, False)

            m_parameter = New EinstellungParameter
            KonfigurationVerteilen()

            ' Clearing m_Logs before Build empties m_LogsView too, so the chart is rebuilt without
            ' any series.
            m_Logs.Clear()

            Build()

            ' The previous file is moved to the top of the recent list before its name is cleared
            ' and the title shows no file.
            RecentFileAdd(m_ConfigFileName)
            RecentFileBuildMenu()

            m_ConfigFileName = ""
            SetTitel()

            AddMessage(My.Resources.Alle_Einstellungen_zurückgesetzt)
        End If
    End Sub

    Private Sub KonfigurationLadenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KonfigurationLadenToolStripMenuItem.Click
        ' The current configuration is offered for saving first; the open dialog appears only if
        ' that step was not cancelled.
        If KonfigurationSpeichern(m_ConfigFileName, True) Then
            Dim openFileDialog1 As New OpenFileDialog
            openFileDialog1.CheckFileExists = True
            openFileDialog1.CheckPathExists = True
            openFileDialog1.DefaultExt = "*.spsxml"
            openFileDialog1.Filter = My.Resources.SPSLogM_XML_Dateien_Filter

            If openFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel Then
                ' KonfigurationLaden has already logged the failure; the message box additionally
                ' tells the user which file was rejected.
                If Not KonfigurationLaden(openFileDialog1.FileName) Then
                    MessageBox.Show(My.Resources.Datei & vbCrLf &
                                openFileDialog1.FileName & vbCrLf &
                                My.Resources.konnte_nicht_geladen_werden,
                                My.Resources.Fehler_Datei_laden,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
                End If

                openFileDialog1 = Nothing
            End If
        End If
    End Sub
    Private Sub EinstellungenSpeichernToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EinstellungenSpeichernToolStripMenuItem.Click
        KonfigurationSpeichern(m_ConfigFileName, False)
    End Sub

    Private Sub EinstellungenSpeichernAlsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EinstellungenSpeichernAlsToolStripMenuItem.Click
        EinstellungenSpeichernAls()
    End Sub
    ''' <summary>
    ''' Asks for a target file and saves to it; returns False when the dialog is cancelled or the
    ''' save fails, which KonfigurationSpeichern passes on.
    ''' </summary>
    Private Function EinstellungenSpeichernAls() As Boolean
        Dim saveFileDialog1 As New SaveFileDialog
        saveFileDialog1.CheckPathExists = True
        saveFileDialog1.DefaultExt = "*.spslogxml"
        saveFileDialog1.Filter = My.Resources.SPSLogM_XML_Dateien_Filter


        If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
            Return False

        End If

        ' Parameter anpassen
        m_bSaveNeed = True

        ' Konfiguration speichern
        If Not KonfigurationSpeichern(saveFileDialog1.FileName, False) Then
            MessageBox.Show(My.Resources.Datei & vbCrLf & saveFileDialog1.FileName & vbCrLf & My.Resources.konnte_nicht_gespeichert_werden,
                            My.Resources.Fehler_Datei_speichern,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
            Return False
        End If

        saveFileDialog1 = Nothing

        Return True
    End Function

    Private Sub DatenbankSpeichernToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DatenbankSpeichernToolStripMenuItem.Click
        ExportDB()
    End Sub

    Private Sub DatenImportierenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DatenImportierenToolStripMenuItem.Click
        ImportDB()
    End Sub
    Private Sub DatenLöschenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DatenLöschenToolStripMenuItem.Click
        DeleteDB()
    End Sub

    Private Sub BeendenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BeendenToolStripMenuItem.Click
        Close()
    End Sub

    Private Sub OnlineVerbindenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OnlineVerbindenToolStripMenuItem.Click
        'Online Neu verbinden
        m_bTriggerBeiUnterbruch = False   ' Wenn von hand online gemacht wurde, dann wird beim Unterbruch nicht die Aufzeichnung gestartet
        ' AnlageEinAus without arguments toggles the connection, and its result becomes the menu
        ' check state.
        OnlineVerbindenToolStripMenuItem.Checked = VisMaster.AnlageEinAus()
    End Sub

    ''' <summary>
    ''' Keeps the online menu check in line with connection changes that VisMaster reports on its
    ''' own.
    ''' </summary>
    Private Sub OnAnlageStatusGeandert(sender As Object, e As StatusAnlageEventArgs)
        OnlineVerbindenToolStripMenuItem.Checked = e.Status
    End Sub

    Private Sub AufzeichnenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AufzeichnenToolStripMenuItem.Click
        ' Aufzeichnung starten
        m_bTriggerBeiUnterbruch = False   ' Wenn von hand gestartet wurde, dann wird beim Unterbruch nicht die Aufzeichnung gestartet

        ' The order of the tests matters: an armed trigger is disarmed first while recording goes
        ' on, because EndTrigger leaves m_bAufzeichnen set; only plain recording is stopped.
        If m_bTriggerAngewaehlt Then
            EndTrigger()
        ElseIf m_bAufzeichnen Then
            AufzeichnungStop()
        Else
            AufzeichnungStart()
        End If
    End Sub

    Private Sub AufzeichnenTriggerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AufzeichnenTriggerToolStripMenuItem.Click
        m_bTriggerBeiUnterbruch = False   ' Wenn von hand gestartet wurde, dann wird beim Unterbruch nicht die Aufzeichnung gestartet

        ' When the trigger is armed the click stops both recording and trigger; otherwise
        ' recording is started if needed, and the trigger is armed only if recording really
        ' started.
        If m_bTriggerAngewaehlt Then
            AufzeichnungStop()
            EndTrigger()
        Else
            If Not m_bAufzeichnen Then
                AufzeichnungStart()
            End If

            If m_bAufzeichnen Then
                BeginTrigger()
            End If
        End If
    End Sub
    Private Sub EditToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditToolStripMenuItem.Click
        ' DialogLogger works on the list and hands back m_Logs; the form adopts the returned list
        ' only when the dialog ends with OK.
        Dim frm As New DialogLogger(m_Logs)

        If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            m_Logs = frm.m_Logs

            m_bSaveNeed = True

            ' aufzeichnung unterbrechen und am schluss wieder starten
            Dim bWarOnline As Boolean = m_bAufzeichnen
            Dim bTriggerWarAngewaehlt As Boolean = m_bTriggerAngewaehlt

            ' Recording and trigger must stop before Build, because Build replaces m_LogsView and
            ' the groups still hold the old items.
            AufzeichnungStop()

            EndTrigger()

            Build()

            ' Recording restarts only if it was running before, and the trigger is re-armed only
            ' if it was armed as well, restoring the previous mode.
            If bWarOnline Then
                AufzeichnungStart()
                If bTriggerWarAngewaehlt Then
                    BeginTrigger()
                End If
            End If
        End If
    End Sub

    Private Sub VerbindungseinstellungenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VerbindungseinstellungenToolStripMenuItem.Click
        ' Copies every connection field from the SPS dialog into the parameters so that the next
        ' save writes them, and switches VisMaster to the direct PLC connection.
        If m_spsEinstellungen.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            m_bSaveNeed = True
            m_parameter.PLC_Protocol = m_spsEinstellungen.p_nSPSProtokoll
            m_parameter.PLC_IPAdresse = m_spsEinstellungen.p_strSPSIpAdress
            m_parameter.PLC_Port = m_spsEinstellungen.p_nSPSPort
            m_parameter.PLC_MpiPC = m_spsEinstellungen.p_nMpiPC
            m_parameter.PLC_MpiPLC = m_spsEinstellungen.p_nMpiSPS
            m_parameter.PLC_MpiSpeed = m_spsEinstellungen.p_nMpiSpeed
            m_parameter.PLC_Rack = m_spsEinstellungen.p_nSPSRack
            m_parameter.PLC_Slot = m_spsEinstellungen.p_nSPSSlot
            m_parameter.PLC_Timeout = m_spsEinstellungen.p_nSPSTimeout
            m_parameter.PLC_Intervall = m_spsEinstellungen.p_nSPSIntervall

            m_parameter.LivebitOn = m_spsEinstellungen.p_bLivebit
            m_parameter.LivebitAdress = m_spsEinstellungen.p_strLivebitAdress

            m_parameter.Reconnect = m_spsEinstellungen.p_bReconnect

            VisMaster.SetSPSDirect(True)
        End If
    End Sub
    Private Sub EinstellungenServerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EinstellungenServerToolStripMenuItem.Click

        Dim frm As New DialogServer(m_parameter)

        ' The dialog receives m_parameter itself, so the port is captured beforehand to detect a
        ' change after OK.
        Dim old As Integer = m_parameter.ServerPort

        If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            m_bSaveNeed = True
            ' dienst neu starten wenn Port geändert wurde oder ob er neu gestartet werden soll.
            If m_parameter.ServerPort <> old Then
                StoppServer()
                ' StartServer below refuses while the old accept loop runs, so a running server
                ' starts again on the new port once that loop has ended.
                If m_thread IsNot Nothing Then m_thread.ContinueWith(Sub() BeginInvoke(New Action(Sub() If m_parameter.ServerEnable Then StartServer())))
            End If

            ' With the port unchanged this either starts the listener or stops it; StartServer
            ' returns False while a listener is still assigned.
            If m_parameter.ServerEnable Then
                StartServer()
            Else
                StoppServer()
            End If
        End If
    End Sub
    Private Sub SpracheWaehlenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SpracheWaehlenToolStripMenuItem.Click
        ' The chosen language is stored elsewhere; with the culture set in the constructor, it
        ' takes effect on the next start.
        Dim frm As New DialogSpracheWaehlen

        frm.ShowDialog()
    End Sub

    Private Sub WebsiteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WebsiteToolStripMenuItem.Click
        ' A failure to start the browser is ignored, so the menu item simply does nothing in that
        ' case.
        Try
            Process.Start("https://datenschreiber.example")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub OnlineHilfeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OnlineHilfeToolStripMenuItem.Click
        Try
            Process.Start(My.Resources.http_spslog_ch_anleitung)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below receive the ClickOnce check and update
    ''' events of whatever deployment object is assigned.
    ''' </summary>
    Private WithEvents ADUpdateAsync As ApplicationDeployment
    Private Sub UpdatesPruefenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UpdatesPruefenToolStripMenuItem.Click
        ' Eigenes neues Update erstellen
        ' siehe auch: http://www.codeproject.com/Articles/38244/How-to-Publish-Your-First-ClickOnce-Application-in

        ' Versionsnummer erhöhen: In Projekteigenschaften auf Button Veröffentlichen klicken. Versionsnummer wird automatisch erhöht.

        ' Wenn in der Kommandozeile "mage.exe -update [dateiname].application -appm "[dateiname].exe.manifest" -version major.minor.revision.build" eingeben

        ' inkl. Zertifikat:
        ' mage.exe -update [dateiname].application -appm "[dateiname].exe.manifest" -version major.minor.revision.build -pfxfile "[path to .pfx file]" -pfxpassword [Your Certificate Password]

        If ApplicationDeployment.IsNetworkDeployed Then
            ' Update checks are possible only for a network-deployed (ClickOnce) installation; a
            ' local build gets the error message instead.
            ADUpdateAsync = ApplicationDeployment.CurrentDeployment
            ADUpdateAsync.CheckForUpdateAsync()

            AddMessage(My.Resources.Suche_nach_Updates_laeuft)
        Else
            MessageBox.Show(My.Resources.Update_nicht_moeglich,
                        My.Resources.Fehler_Update,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub ADUpdateAsync_CheckForUpdateProgressChanged(sender As Object, e As System.Deployment.Application.DeploymentProgressChangedEventArgs) Handles ADUpdateAsync.CheckForUpdateProgressChanged

    End Sub

    Private Sub ADUpdateAsync_CheckForUpdateCompleted(sender As Object, e As System.Deployment.Application.CheckForUpdateCompletedEventArgs) Handles ADUpdateAsync.CheckForUpdateCompleted
        ' A failed check is reported in a message box and in the log, and processing ends there.
        If e.Error IsNot Nothing Then
            MessageBox.Show(
                My.Resources.Die_Ueberpruefung_nach_Updates_ist_fehlgeschlagen + vbLf + vbLf +
                My.Resources.Bitte_pruefen_Sie_die_Netzwerkverbindung + " " + e.Error.Message,
                My.Resources.Fehler_Update,
                MessageBoxButtons.OK,
                MessageBoxIcon.Error)
            AddError(My.Resources.Die_Ueberpruefung_nach_Updates_ist_fehlgeschlagen + " " + My.Resources.Fehler + ": " + e.Error.Message)
            Return
        End If

        If e.Cancelled Then
            MessageBox.Show(
                My.Resources.Der_Update_Vorgang_wurde_abgebrochen,
                My.Resources.Abbruch_Update,
                MessageBoxButtons.OK,
                MessageBoxIcon.Error)
            AddError(My.Resources.Der_Update_Vorgang_wurde_abgebrochen)
        End If

        If e.UpdateAvailable Then
            ' An optional update is installed only after the user confirms; a required one is
            ' announced together with its minimum version and installed without asking.
            If Not e.IsUpdateRequired Then
                Dim dr As DialogResult = MessageBox.Show(
                    My.Resources.Ein_Update_ist_verfuegbar,
                    My.Resources.Update_verfuegbar, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)

                If System.Windows.Forms.DialogResult.OK = dr Then
                    BeginUpdate()
                End If
            Else
                MessageBox.Show(My.Resources.Ein_wichtiges_Update_ist_verfuegbar + " " +
                    My.Resources.Neue_Version + ": " + e.MinimumRequiredVersion.ToString() + ". " +
                    My.Resources.Das_Update_wird_installiert_und_SPSLogger_wird_neu_gestartet,
                    My.Resources.Update_verfuegbar, MessageBoxButtons.OK, MessageBoxIcon.Information)

                BeginUpdate()
            End If
        Else
            MessageBox.Show(My.Resources.SPSLogger_ist_auf_dem_neusten_Stand, My.Resources.SPSLogger_aktuell, MessageBoxButtons.OK, MessageBoxIcon.Information)
            AddMessage(My.Resources.SPSLogger_ist_auf_dem_neusten_Stand)
        End If
    End Sub

    ''' <summary>
    ''' Plant and trigger are stopped before the download starts, so no recording runs while files
    ''' are replaced; UpdateAsync reports through ADUpdateAsync_UpdateCompleted.
    ''' </summary>
    Private Sub BeginUpdate()
        VisMaster.AnlageEinAus(False, False)
        EndTrigger()

        ADUpdateAsync = ApplicationDeployment.CurrentDeployment
        ADUpdateAsync.UpdateAsync()

        AddMessage(My.Resources.Herunterladen_des_Updates_laeuft)
    End Sub

    Private Sub ADUpdateAsync_UpdateProgressChanged(sender As Object, e As System.Deployment.Application.DeploymentProgressChangedEventArgs) Handles ADUpdateAsync.UpdateProgressChanged

    End Sub

    Private Sub ADUpdateAsync_UpdateCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles ADUpdateAsync.UpdateCompleted
        If e.Cancelled Then
            MessageBox.Show(
                My.Resources.Der_Update_Vorgang_wurde_abgebrochen,
                My.Resources.Abbruch_Update,
                MessageBoxButtons.OK,
                MessageBoxIcon.Error)
            AddError(My.Resources.Der_Update_Vorgang_wurde_abgebrochen)
            Return
        End If

        If e.Error IsNot Nothing Then
            MessageBox.Show(
                My.Resources.Update_nicht_moeglich & vbLf & vbLf &
                My.Resources.Bitte_pruefen_Sie_die_Netzwerkverbindung + " " + e.Error.Message,
                My.Resources.Fehler_Update,
                MessageBoxButtons.OK,
                MessageBoxIcon.Error)
            AddError(My.Resources.Update_nicht_moeglich & " " & My.Resources.Fehler & ": " & e.Error.Message)
            Return
        End If

        ' The new version runs only after Application.Restart; declining keeps the old version
        ' running until the next start.
        Dim dr As DialogResult = MessageBox.Show(My.Resources.SPSLogger_wurde_aktualisert_Neustart_durchfuehren, My.Resources.Neustart, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
        If dr = System.Windows.Forms.DialogResult.OK Then
            Application.Restart()
        End If
    End Sub

    Private Sub InfoSPSLoggerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InfoSPSLoggerToolStripMenuItem.Click

        ' Shown without a modal loop, so the logger keeps running while the dialog is open.
        Dim frm As AboutBox = New AboutBox
        frm.Show()
    End Sub

    Private Sub OnAnlageOnStartOPC(sender As Object, e As StatusAnlageEventArgs)
        Dim opcClient As OPCUAClient = VisMaster.GetOPCClient()

        ' A new OPC group is created on every plant start; AufzeichnungStart creates one as well
        ' when recording starts without it.
        m_GruppeOPC = New OPCUAGruppeVisValue(opcClient)
        m_GruppeOPC.Init("Logger", m_parameter.OPCConnection, Me, 100, 0)
    End Sub

    Private Sub OnAnlageOnStartSPS(sender As Object, e As StatusAnlageEventArgs)
        Dim spsClient As SPSClient = VisMaster.GetSPSClient()

        ' The SPS group is created here once per plant start; AufzeichnungStart only adds the log
        ' items to it.
        m_GruppeSPS = New SPSGruppeVisValue(spsClient)
        m_GruppeSPS.Init("Logger", Me)
    End Sub

    Private Sub OnAnlageStoppedOPC(sender As Object, e As StatusAnlageEventArgs)
        ' RemoveGroup must run before the field is cleared, otherwise the group stays registered
        ' at the client.
        If m_GruppeOPC IsNot Nothing Then
            m_GruppeOPC.RemoveGroup()
            m_GruppeOPC = Nothing
        End If
    End Sub

    Private Sub OnAnlageStoppedSPS(sender As Object, e As StatusAnlageEventArgs)
        If m_GruppeSPS IsNot Nothing Then
            m_GruppeSPS.RemoveGroup()
            m_GruppeSPS = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Set when an armed trigger was ended by a connection interruption, so the next plant start
    ''' re-arms it; every manual action clears it.
    ''' </summary>
    Private m_bTriggerBeiUnterbruch As Boolean

    Private Sub OnAnlageStatusGestartet(sender As Object, e As StatusAnlageEventArgs)
        ' Recording starts automatically whenever the connection comes up, and the trigger is
        ' re-armed only after an interruption.
        m_bOnline = True

        AufzeichnungStart()

        If m_bTriggerBeiUnterbruch Then
            BeginTrigger()
        End If
    End Sub
    Private Sub OnAnlageStatusGestoppt(sender As Object, e As StatusAnlageEventArgs)
        ' Recording stops first and the trigger after it; Unterbrochen is remembered only if the
        ' trigger was armed at the time of the stop.
        AufzeichnungStop()

        If m_bTriggerAngewaehlt Then
            EndTrigger()

            m_bTriggerBeiUnterbruch = e.Unterbrochen
        End If

        m_bOnline = False
    End Sub

    Private Sub btStart_Click(sender As Object, e As EventArgs) Handles btStart.Click
        ' Start manuel
        m_bTriggerBeiUnterbruch = False   ' Wenn von hand gestartet wurde, dann wird beim Unterbruch nicht die Aufzeichnung gestartet

        ' A manual start turns trigger mode into plain recording: the trigger is disarmed and
        ' recording continues or begins.
        If m_bTriggerAngewaehlt Then
            EndTrigger()
        End If

        If Not m_bAufzeichnen Then
            AufzeichnungStart()
        End If
    End Sub
    Private Sub btStartTrigger_Click(sender As Object, e As EventArgs) Handles btStartTrigger.Click
        ' Start Trigger
        m_bTriggerBeiUnterbruch = False   ' Wenn von hand gestartet wurde, dann wird beim Unterbruch nicht die Aufzeichnung gestartet

        ' The trigger can only be armed when recording actually runs, so a failed start, for
        ' example with no entries, leaves it disarmed.
        If Not m_bAufzeichnen Then
            AufzeichnungStart()
        End If

        If m_bAufzeichnen Then
            BeginTrigger()
        End If
    End Sub

    Private Sub btStopp_Click(sender As Object, e As EventArgs) Handles btStopp.Click
        m_bTriggerBeiUnterbruch = False       'Wenn von hand gestoppt wurde, dann wird beim Unterbruch nicht die Aufzeichnung gestartet

        ' Nothing is done while not recording, so a stop click cannot disarm a trigger on its own.
        If m_bAufzeichnen Then
            AufzeichnungStop()

            EndTrigger()
        End If
    End Sub

    ''' <summary>
    ''' Runs every 100 ms while recording; values are checked on each tick, but the chart is redrawn
    ''' only in real-time view.
    ''' </summary>
    Private Sub TimerDB_Tick(sender As Object, e As EventArgs) Handles m_timerEchtzeit.Tick
        ' Punkte einzeichnen, welche in der Datenbank gespeichert wurden
        CheckOnlineValue()

        If m_bEchtzeit Then
            UpdateChart()
        End If
    End Sub

    Private Sub tbBereich_ValueChanged(sender As Object, e As EventArgs) Handles tbBereich.ValueChanged
        ' Range changes load data anew because the visible span may leave the loaded chart range.
        If m_bInit Then
            UpdateChart(True)
        End If
    End Sub
    Private Sub cbZeitbereich_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbZeitbereich.SelectedValueChanged
        If (m_bInit) Then
            UpdateChart(True)
        End If
    End Sub

    Private Sub btZoomPlus_Click(sender As Object, e As EventArgs) Handles btZoomPlus.Click
        ' m_bInit is cleared so that setting the range value and the unit below does not start two
        ' chart reloads; a single UpdateChart follows at the end.
        m_bInit = False
        ' With a value of 1 the unit steps down and the value is multiplied by 30, so 1 min
        ' becomes 30 s; with seconds and value 1 nothing changes. Otherwise the value is halved,
        ' for example 60 to 30.
        If tbBereich.Value < 2 Then
            If CInt(cbZeitbereich.SelectedValue) >= 60 Then
                tbBereich.Value *= 30
                cbZeitbereich.SelectedIndex -= 1
            End If
        Else
            tbBereich.Value = Math.Round(tbBereich.Value / 2)
        End If

        If 0 <> m_LogsView.Count Then
            m_dteMaxDB = DBGetLastDate()

            ' The new window is centred on the cursor of the first entry: with a 30 s span the end
            ' becomes cursor + 15 s, but never later than the last stored value.
            Dim dteCentr As Date = m_LogsView(0).GetXCursor
            If dteCentr <> Nothing Then
                m_dteMaxView = dteCentr.AddSeconds(GetViewTimeSpan() / 2)

                If m_dteMaxView > m_dteMaxDB Then
                    m_dteMaxView = m_dteMaxDB
                End If
            End If
        End If
        m_bInit = True

        UpdateChart()
    End Sub

    Private Sub btZoomMinus_Click(sender As Object, e As EventArgs) Handles btZoomMinus.Click
        m_bInit = False
        ' Above 30 the value is divided by 30 and the unit steps up, so 60 s becomes 2 min and 40
        ' min becomes 1 h; in hours the value is set to 60. Otherwise it doubles, for example 20
        ' to 40.
        If tbBereich.Value > 30 Then
            If CInt(cbZeitbereich.SelectedValue) <= 60 Then
                tbBereich.Value = Math.Round(tbBereich.Value / 30)
                cbZeitbereich.SelectedIndex += 1
            Else
                tbBereich.Value = 60
            End If
        Else
            tbBereich.Value *= 2
        End If

        If 0 <> m_LogsView.Count Then
            Dim dteCentr As Date = m_LogsView(0).GetXCursor
            If dteCentr <> Nothing Then
                ' Same centring as zoom-in: the end is cursor plus half the new span, clamped to
                ' the last stored timestamp.
                m_dteMaxView = dteCentr.AddSeconds(GetViewTimeSpan() / 2)

                m_dteMaxDB = DBGetLastDate()

                If m_dteMaxView > m_dteMaxDB Then
                    m_dteMaxView = m_dteMaxDB
                End If
            End If
        End If
        m_bInit = True

        UpdateChart(True)
    End Sub

    Private Sub btAnfang_Click(sender As Object, e As EventArgs) Handles btAnfang.Click
        m_bEchtzeit = False
        m_bZuletztEchtzeit = False

        ' The view end is set one span after the oldest record, so the window starts exactly at
        ' the first stored value; FarbeButtons checks this same equality.
        m_dteMaxView = m_dteMinDB.AddSeconds(GetViewTimeSpan())

        UpdateChart()
    End Sub

    Private Sub btZurueck_Click(sender As Object, e As EventArgs) Handles btZurueck.Click
        m_bEchtzeit = False
        m_bZuletztEchtzeit = False

        ' Steps back by half a span, and never before the window that starts at the first record.
        m_dteMaxView = m_dteMaxView.AddSeconds(-GetViewTimeSpan() / 2)

        If m_dteMaxView < m_dteMinDB.AddSeconds(GetViewTimeSpan()) Then
            m_dteMaxView = m_dteMinDB.AddSeconds(GetViewTimeSpan())
        End If

        UpdateChart()
    End Sub
    Private Sub btVor_Click(sender As Object, e As EventArgs) Handles btVor.Click
        m_bEchtzeit = False
        m_bZuletztEchtzeit = False

        ' While recording, the data end is now, so paging forward can reach the live edge;
        ' otherwise it is the newest stored timestamp.
        If m_bAufzeichnen Then
            m_dteMaxDB = Now
        Else
            m_dteMaxDB = DBGetLastDate()
        End If

        ' Steps forward by a full span, clamped at the data end.
        m_dteMaxView = m_dteMaxView.AddSeconds(GetViewTimeSpan())

        If m_dteMaxView > m_dteMaxDB Then
            m_dteMaxView = m_dteMaxDB
        End If

        UpdateChart()
    End Sub
    Private Sub btEnde_Click(sender As Object, e As EventArgs) Handles btEnde.Click
        m_bEchtzeit = False
        m_bZuletztEchtzeit = False

        If m_bAufzeichnen Then
            m_dteMaxDB = Now
        Else
            ' Without recording the view ends 100 ms before the last stored value.
            m_dteMaxDB = DBGetLastDate.AddMilliseconds(-100)
        End If
        m_dteMaxView = m_dteMaxDB

        UpdateChart()
    End Sub
    Private Sub btEchtzeit_Click(sender As Object, e As EventArgs) Handles btEchtzeit.Click
        m_bEchtzeit = True
        m_bZuletztEchtzeit = True

        ' Real-time view reloads at once; UpdateChart then sets the window to end at now.
        UpdateChart(True)
    End Sub
    ''' <summary>
    ''' Highlights the button that matches the current position: real time, the end (same second as
    ''' the data end) or the start (window exactly at the first record).
    ''' </summary>
    Private Sub FarbeButtons()
        btAnfang.BackColor = SystemColors.Control
        btEnde.BackColor = SystemColors.Control
        btEchtzeit.BackColor = SystemColors.Control

        If m_bEchtzeit Then
            btEchtzeit.BackColor = SystemColors.ControlDark
        Else
            If DateDiff(DateInterval.Second, m_dteMaxView, m_dteMaxDB) = 0 Then
                btEnde.BackColor = SystemColors.ControlDark
            End If

            If m_dteMaxView = m_dteMinDB.AddSeconds(GetViewTimeSpan()) Then
                btAnfang.BackColor = SystemColors.ControlDark
            End If
        End If
    End Sub


    Private Sub DateTimePicker1_Enter(sender As Object, e As EventArgs) Handles DateTimePicker1.Enter
        ' The picker is limited to the days that hold data each time it gets focus, since the
        ' stored range changes while recording.
        DateTimePicker1.MinDate = m_dteMinDB.Date
        DateTimePicker1.MaxDate = DBGetLastDate.Date
    End Sub
    Private Sub DateTimePicker1_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker1.ValueChanged
        m_bEchtzeit = False
        m_bZuletztEchtzeit = False

        m_dteMaxDB = DBGetLastDate()

        ' Only a change of day jumps: the window then begins at the first record on or after the
        ' chosen day's midnight, or at midnight itself if there is none.
        If m_dteMaxView.Date <> DateTimePicker1.Value.Date Then
            m_dteMinView = DBGetNextDate(DateTimePicker1.Value.Date)
            m_dteMaxView = m_dteMinView.AddSeconds(GetViewTimeSpan())

            UpdateChart()
        End If
    End Sub

    Private Sub Chart1_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseClick
        ' All entries get the same pixel position, so every chart area shows its cursor at the
        ' same time.
        For Each item As Logzeile In m_LogsView
            item.SetXCursor(e.X)
        Next
    End Sub


    ''' <summary>
    ''' Left and Right move the shared cursor; the method returns True so the focused control does
    ''' not handle these keys as well.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Left
                ' Calc Time step
                If m_LogsView.Count > 0 Then
                    ' Höheres Log Cursor bestimmen
                    Dim dte As Date = m_LogsView(0).GetXCursor
                    Dim tspan As TimeSpan = m_dteMaxView - m_dteMinView
                    ' One step is 0.1 % of the visible span, so a 3600 s window moves by 3.6 s per
                    ' key press.
                    Dim dblMillisecondsToAdd As Double = tspan.TotalMilliseconds * -0.001
                    dte = dte.AddMilliseconds(dblMillisecondsToAdd)
                    ' When the cursor leaves the window, the view shifts by ten steps (1 % of the
                    ' span) and stops at the window that starts at the first record, where the
                    ' cursor is set to that record.
                    If dte < m_dteMinView Then
                        m_dteMaxView = m_dteMaxView.AddMilliseconds(dblMillisecondsToAdd * 10)

                        If m_dteMaxView < m_dteMinDB.AddSeconds(GetViewTimeSpan()) Then
                            m_dteMaxView = m_dteMinDB.AddSeconds(GetViewTimeSpan())
                            dte = m_dteMinDB
                        End If

                        UpdateChart()
                    End If

                    For Each item As Logzeile In m_LogsView
                        item.SetXCursorDate(dte)
                    Next
                End If

                Return True
            Case Keys.Right
                ' Calc Time step
                If m_LogsView.Count > 0 Then
                    ' Höheres Log Cursor bestimmen
                    Dim dte As Date = m_LogsView(0).GetXCursor
                    Dim tspan As TimeSpan = m_dteMaxView - m_dteMinView
                    ' Mirrors the left case: a positive step of 0.1 % of the span, with the view
                    ' shifted by ten steps once the cursor passes the window end.
                    Dim dblMillisecondsToAdd As Double = tspan.TotalMilliseconds * 0.001
                    dte = dte.AddMilliseconds(dblMillisecondsToAdd)
                    If dte > m_dteMaxView Then
                        m_dteMaxView = m_dteMaxView.AddMilliseconds(dblMillisecondsToAdd * 10)

                        ' At the data end the view and the cursor are both clamped to the last
                        ' stored timestamp.
                        If m_dteMaxView > m_dteMaxDB Then
                            m_dteMaxView = m_dteMaxDB
                            dte = m_dteMaxDB
                        End If

                        UpdateChart()
                    End If

                    For Each item As Logzeile In m_LogsView
                        item.SetXCursorDate(dte)
                    Next
                End If

                Return True
        End Select

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub AufzeichnungStart()
        ' Entries whose Check fails are removed from m_LogsView first, so a configuration with
        ' only invalid entries is rejected with the message below.
        CheckLogItems()
        If m_LogsView.Count = 0 Then
            MessageBox.Show(My.Resources.Es_sind_keine_Eintraege_vorhanden, My.Resources.Fehler, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Anlage Starten
        If Not m_bOnline Then
            ' If the plant is offline it is switched on first; items are added below only when
            ' m_bOnline is already True, so otherwise recording begins via
            ' OnAnlageStatusGestartet.
            VisMaster.AnlageEinAus(True, False)
        End If

        If Not m_bAufzeichnen Then
            If m_bOnline Then
                Dim spsClient As SPSClient = VisMaster.GetSPSClient
                Dim opcClient As OPCUAClient = VisMaster.GetOPCClient

                ' The PLC client takes precedence; the OPC path is used only when no SPS client
                ' exists, and without either client recording does not start.
                If spsClient IsNot Nothing Then
                    ' Items gesetzt?
                    For Each log As Logzeile In m_LogsView
                        log.AddSPSItem(m_GruppeSPS)
                    Next

                    m_bAufzeichnen = True
                ElseIf opcClient IsNot Nothing Then
                    ' The OPC group may already exist from OnAnlageOnStartOPC; it is created here
                    ' only if it is missing, because AufzeichnungStop removes it.
                    If m_GruppeOPC Is Nothing Then
                        m_GruppeOPC = New OPCUAGruppeVisValue(opcClient)
                        m_GruppeOPC.Init("Logger", m_parameter.OPCConnection, Me, 100, 0)
                    End If

                    ' Items gesetzt?
                    For Each log As Logzeile In m_LogsView
                        log.AddOPCItem(m_GruppeOPC)
                    Next

                    m_bAufzeichnen = True
                End If


                If m_bAufzeichnen Then
                    ' Real-time view is restored from the last choice, and the chart reloads
                    ' because new values are now arriving.
                    m_bEchtzeit = m_bZuletztEchtzeit

                    m_timerEchtzeit.Interval = 100
                    m_timerEchtzeit.Enabled = True

                    UpdateChart(True)

                    'Logger ist Online. Farben anpassen
                    btStart.BackColor = System.Drawing.Color.Green
                    btStartTrigger.BackColor = System.Drawing.Color.LightGray

                    AufzeichnenToolStripMenuItem.Checked = True
                    AufzeichnenTriggerToolStripMenuItem.Checked = False

                    ' Timer für Werteänderung des einzelnen Wertes
                    For Each item As Logzeile In m_LogsView
                        ' The handler is added once per start, paired with the RemoveHandler in
                        ' AufzeichnungStop; both are guarded by m_bAufzeichnen, so no handler is
                        ' attached twice.
                        AddHandler item.ValueSingleChange, AddressOf OnValueSingleChange
                    Next
                    ' Forces the next server message to be rebuilt so clients see the new
                    ' recording state.
                    m_bValueForServerChanged = True
                End If
            End If
        End If
    End Sub
    Private Sub AufzeichnungStop()
        If m_bAufzeichnen Then
            'Echtzeit Timer stoppen
            m_timerEchtzeit.Enabled = False

            'Logger ist Online. Farben zurücksetzen
            btStart.BackColor = System.Drawing.Color.LightGray
            btStartTrigger.BackColor = System.Drawing.Color.LightGray
            AufzeichnenToolStripMenuItem.Checked = False
            AufzeichnenTriggerToolStripMenuItem.Checked = False

            m_bAufzeichnen = False
            m_bEchtzeit = False

            ' Items für SPS delete
            If m_GruppeSPS IsNot Nothing Then m_GruppeSPS.RemoveItems()

            ' Items für OPC delete
            If m_GruppeOPC IsNot Nothing Then
                m_GruppeOPC.RemoveGroup()
                m_GruppeOPC = Nothing
            End If

            ' Writes each entry's final values before the data end is refreshed, so m_dteMaxDB
            ' includes them and the button colours match.
            EndPoint()

            m_dteMaxDB = DBGetLastDate()

            FarbeButtons()

            ' Timer für Werteänderung einzelner Wert
            For Each item As Logzeile In m_LogsView
                ' Detaches the value-change handler added in AufzeichnungStart and marks the
                ' server message for a rebuild.
                RemoveHandler item.ValueSingleChange, AddressOf OnValueSingleChange
            Next
            m_bValueForServerChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the chart from m_Logs: clears all series, areas and annotations, refills m_LogsView
    ''' with the active entries and stacks one area per entry from the top down, keeping the cursor
    ''' time of the previous first entry.
    ''' </summary>
    Private Sub Build()
        ' Logzeile bauen
        Dim dteAnzeigeTimeOld As Date = Now

        Me.Cursor = Cursors.WaitCursor

        Try
            If 0 <> m_LogsView.Count Then
                dteAnzeigeTimeOld = m_LogsView(0).GetXCursor
            End If

            ' Reset
            Chart1.Series.Clear()

            While Chart1.ChartAreas.Count > 0
                Chart1.ChartAreas.RemoveAt(0)
            End While
            Chart1.Annotations.Clear()

            m_LogsView.Clear()

            For Each log As Logzeile In m_Logs
                If log.Aktiv Then
                    m_LogsView.Add(log)
                End If
            Next

            ' Areas are placed from y = 20 down; each Create returns the position for the next
            ' one, and the chart grows before each area so it fits.
            Dim nPosition As Integer = 20

            For iLogsView = 0 To m_LogsView.Count - 2

                ResizeChart(nPosition + m_LogsView(iLogsView).Hoehe)
                nPosition = m_LogsView(iLogsView).Create(Chart1, nPosition, False)
                m_LogsView(iLogsView).SetXCursorDate(dteAnzeigeTimeOld)
            Next

            If m_LogsView.Count > 0 Then
                ResizeChart(nPosition + m_LogsView.Last.Hoehe)
                ' Only the last area is created with True, and it gets the date axis title, since
                ' UpdateChart writes the current date into that title.
                m_LogsView.Last.Create(Chart1, nPosition, True)
                ' start Date
                m_LogsView.Last.SetXCursorDate(dteAnzeigeTimeOld)

                m_LogsView.Last.GetArea.AxisX.TitleFont = New System.Drawing.Font("Arial", 10)
                m_LogsView.Last.GetArea.AxisX.TitleAlignment = StringAlignment.Far
                m_LogsView.Last.GetArea.AxisX.Title = My.Resources.Datum
            End If

            ' The DB bounds must be known before the chart range and the view check below use
            ' them.
            m_dteMinDB = DBGetFirstDate()
            m_dteMaxDB = DBGetLastDate()

            ' Werte laden
            ' Anfangsdatum
            m_dteMinChart = DBGetMinDate(m_dteMaxChart, m_MAX)
            If m_dteMinChart.AddDays(10) < m_dteMaxChart Then
                m_dteMinChart = m_dteMaxChart.AddDays(-10)
            End If

            ' A view outside the stored data jumps to 100 ms before the newest record that is not
            ' later than the chart end.
            If m_dteMaxView < m_dteMinDB Or m_dteMaxView > m_dteMaxDB Then
                m_dteMaxView = DBGetMaxDate(m_dteMaxChart).AddMilliseconds(-100)
            End If

        Catch ex As Exception
            AddError("Error in LayoutLogger Build (" & ex.ToString & ")")
        End Try

        UpdateChart(True)

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' The chart only grows, with 20 pixels to spare, while the scroll area always follows the
    ''' required height plus 30 pixels.
    ''' </summary>
    Private Sub ResizeChart(ByVal height As Integer)
        ' Höhe Fenster
        If Chart1.Size.Height < height Then
            Chart1.Size = New System.Drawing.Size(Chart1.Size.Width, height + 20)
        End If

        ' Scroll anpassen
        Panel2.AutoScrollMinSize = New System.Drawing.Size(0, height + 30)
    End Sub


    Public Sub CheckOnlineValue()
        For Each log As Logzeile In m_LogsView
            log.CheckOnlineValue()
        Next
    End Sub

    ''' <summary>
    ''' Computes the visible window, reloads values from the database when needed or when bLoad is
    ''' set, lets every entry draw its part, and then syncs the axis title, the date picker and the
    ''' button colours.
    ''' </summary>
    Public Sub UpdateChart(Optional bLoad As Boolean = False)
        Dim dteNow As Date = Now
        Try
            If m_bEchtzeit Then
                ' In real-time view the window ends now; the chart range covers twice the span, so
                ' with 60 s at 12:00:00 the view is 11:59:00 to 12:00:00 and the data range is
                ' 11:58:00 to 12:00:00.
                m_dteMaxView = dteNow
                m_dteMinView = m_dteMaxView.AddSeconds(-GetViewTimeSpan())
                m_dteMaxChart = m_dteMaxView
                m_dteMinChart = m_dteMinView - (m_dteMaxView - m_dteMinView)


                If 0 <> m_LogsView.Count Then
                    ' In real-time view no end label is drawn on the date axis.
                    m_LogsView.Last.GetArea.AxisX.LabelStyle.IsEndLabelVisible = False
                End If
            Else

                m_dteMinView = m_dteMaxView.AddSeconds(-GetViewTimeSpan())

                ' The view needs one hour of data on each side, but never beyond now.
                Dim dteMinChartRequest As Date = m_dteMinView.AddHours(-1)
                Dim dteMaxChartRequest As Date = m_dteMaxView.AddHours(1)
                If dteMaxChartRequest > dteNow Then
                    dteMaxChartRequest = dteNow
                End If

                ' Data is reloaded only if the loaded range misses that margin on a side where the
                ' database still has data; the new range then adds two more hours and is clamped
                ' to the DB bounds. A 10:00–11:00 view thus loads 07:00–14:00.
                If (m_dteMinChart > dteMinChartRequest And m_dteMinChart > m_dteMinDB) Or (m_dteMaxChart < dteMaxChartRequest And m_dteMaxChart < m_dteMaxDB) Then
                    m_dteMinChart = dteMinChartRequest.AddHours(-2)
                    If m_dteMinChart < m_dteMinDB Then
                        m_dteMinChart = m_dteMinDB
                    End If

                    m_dteMaxChart = dteMaxChartRequest.AddHours(2)
                    If m_dteMaxChart > m_dteMaxDB Then
                        m_dteMaxChart = m_dteMaxDB
                    End If

                    bLoad = True
                End If
            End If

            If bLoad Then
                For Each log As Logzeile In m_LogsView
                    log.LoadFromDB(m_dteMinChart, m_dteMaxChart)
                Next
                ' Logged only when debug output is switched on; AddDebug drops it otherwise.
                AddDebug("Load new value in diagramm (" + m_dteMinChart.ToString + " - " + m_dteMaxChart.ToString + ")")
            End If

            ' Daten einzeichnen
            For Each log As Logzeile In m_LogsView
                ' Every entry gets the chart start besides the window, so it can place values from
                ' the loaded range into the visible part.
                log.Update(m_dteMinChart, m_dteMinView, m_dteMaxView, m_bEchtzeit)
            Next

            If 0 <> m_LogsView.Count Then
                ' Datum aktuell
                m_LogsView.Last.GetArea.AxisX.Title = m_dteMaxView.ToString("d", CultureInfo.CurrentCulture)

                ' Ende wert grössere als Anfanfswert?
                If tbBereich.Value < 2 Then
                    m_LogsView.Last.GetArea.AxisX.LabelStyle.IsEndLabelVisible = True
                Else
                    m_LogsView.Last.GetArea.AxisX.LabelStyle.IsEndLabelVisible = False
                End If

                ' DateTimePicker
                If (DateTimePicker1.Value.Date <> m_dteMaxView.Date) Then
                    ' MaxDate is raised first, because the picker refuses a Value beyond MaxDate;
                    ' this happens when recording passes midnight.
                    If (DateTimePicker1.MaxDate.Date < m_dteMaxView.Date) Then
                        DateTimePicker1.MaxDate = m_dteMaxView.Date
                        DateTimePicker1.Value = m_dteMaxView.Date
                    Else
                        'Wenn Wert im Picker -1 Tag, dann sofort setzen
                        DateTimePicker1.Value = m_dteMaxView.Date
                    End If

                End If
            End If

            ' Farbe knöpfe anpassen
            FarbeButtons()

        Catch ex As Exception
            AddError("Error in LayoutLogger UpdateChart (" & ex.ToString + ")")
        End Try

    End Sub

    ''' <summary>
    ''' Returns True if a count query on T_Logger succeeds and False if the query throws, for
    ''' example when the database cannot be opened.
    ''' </summary>
    Public Function DBExists() As Boolean
        Try
            Dim cnt As Integer = m_Context.T_Logger.Count
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Number of stored rows, or 0 when the query fails; the failure is logged.
    ''' </summary>
    Private Function DBGetCount() As Integer
        Try
            Return m_Context.T_Logger.Count
        Catch ex As Exception
            AddError("Error in LayoutLogger GetCount (" & ex.ToString + ")")
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Takes the maxRecord newest rows not later than maxDate and returns the smallest date among
    ''' them; an empty result or a failing query returns maxDate itself.
    ''' </summary>
    Private Function DBGetMinDate(ByVal maxDate As Date, ByVal maxRecord As Integer) As Date
        Try
            Dim dte As Date = m_Context.T_Logger.Where(Function(log) log.Datum <= maxDate).OrderByDescending(Function(log) log.Datum).Take(maxRecord).Min(Function(log) log.Datum)
            If dte = Nothing Then
                Return maxDate
            Else
                Return dte
            End If
        Catch ex As Exception

        End Try
        Return maxDate
    End Function

    ''' <summary>
    ''' With one record in descending order this is the newest timestamp not later than maxDate, or
    ''' maxDate itself if none exists or the query fails.
    ''' </summary>
    Private Function DBGetMaxDate(ByVal maxDate As Date) As Date
        Const maxRecord As Integer = 1
        Try
            Dim dte As Date = m_Context.T_Logger.Where(Function(log) log.Datum <= maxDate).OrderByDescending(Function(log) log.Datum).Take(maxRecord).Min(Function(log) log.Datum)
            If dte = Nothing Then
                Return maxDate
            Else
                Return dte
            End If
        Catch ex As Exception

        End Try
        Return maxDate
    End Function

    ''' <summary>
    ''' Earliest timestamp at or after actDate; with no such row, or on an error, actDate itself is
    ''' returned.
    ''' </summary>
    Private Function DBGetNextDate(ByVal actDate As Date) As Date
        Const maxRecord As Integer = 1
        Try
            Dim dte As Date = m_Context.T_Logger.Where(Function(log) log.Datum >= actDate).OrderBy(Function(log) log.Datum).Take(maxRecord).Max(Function(log) log.Datum)
            If dte = Nothing Then
                Return actDate
            Else
                Return dte
            End If
        Catch ex As Exception

        End Try
        Return actDate
    End Function
    ''' <summary>
    ''' Deletes every row whose Datum is among the _count oldest timestamps, using raw SQL; a
    ''' failure is logged and returns False.
    ''' </summary>
    Private Function DBDeleteOld(_count As Integer) As Boolean
        Try
            Dim strSQL As String = "DELETE FROM [T_Logger] WHERE Datum IN (SELECT TOP " & _count & " Datum FROM [T_Logger] ORDER BY Datum)"
            m_Context.Database.ExecuteSqlCommand(strSQL)
        Catch ex As Exception
            AddError("Error in LayoutLogger DeleteOld (" & ex.ToString + ")")
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Clears the whole table in one statement without loading rows into the context; returns False
    ''' after logging any failure.
    ''' </summary>
    Private Function DBDeleteAll() As Boolean
        Try
            Dim strSQL As String = "DELETE FROM T_Logger"
            m_Context.Database.ExecuteSqlCommand(strSQL)

            Return True
        Catch ex As Exception
            AddError("Error in LayoutLogger DeleteAll - Delete (" & ex.ToString + ")")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Deletes the half-open range [_begin, _end) by loading the matching rows into the context and
    ''' saving the removal.
    ''' </summary>
    Private Function DBDeletePart(_begin As Date, _end As Date) As Boolean
        Try
            Dim filter = m_Context.T_Logger.Where(Function(log) log.Datum >= _begin And log.Datum < _end)
            m_Context.T_Logger.RemoveRange(filter)
            m_Context.SaveChanges()

            Return True
        Catch ex As Exception
            AddError("Error in LayoutLogger DeletePart (" & ex.ToString + ")")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Like DBDeletePart, but rows whose Wert is Nothing are kept; the trigger logic relies on this
    ''' to remove recorded values while leaving these rows.
    ''' </summary>
    Private Function DBDeletePartWithoutNull(_begin As Date, _end As Date) As Boolean
        Try
            Dim filter = m_Context.T_Logger.Where(Function(log) log.Datum >= _begin And log.Datum < _end And log.Wert IsNot Nothing)
            m_Context.T_Logger.RemoveRange(filter)
            m_Context.SaveChanges()

            Return True
        Catch ex As Exception
            AddError("Error in LayoutLogger DeletePartWithoutNull (" & ex.ToString + ")")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Oldest timestamp, or the current time when the table is empty or the query fails, so
    ''' navigation always has a valid start.
    ''' </summary>
    Private Function DBGetFirstDate() As Date
        Try
            Dim dte As DateTime = m_Context.T_Logger.Min(Function(tab) tab.Datum)
            If dte = Nothing Then
                Return Now
            Else
                Return dte
            End If
        Catch ex As Exception

        End Try
        Return Now
    End Function
    ''' <summary>
    ''' Newest timestamp with the same fallback to now; the navigation and zoom code clamps the view
    ''' to this value.
    ''' </summary>
    Private Function DBGetLastDate() As Date
        Try
            Dim dte As Date = m_Context.T_Logger.Max(Function(tab) tab.Datum)
            If dte = Nothing Then
                Return Now
            Else
                Return dte
            End If
        Catch ex As Exception

        End Try
        Return Now
    End Function

    ''' <summary>
    ''' All entries first store their current value and only then their end value, so each call
    ''' sequence is finished for every entry before the next starts.
    ''' </summary>
    Private Sub EndPoint()
        ' all Logs
        For Each log As Logzeile In m_LogsView
            log.ValueInDB()
        Next

        For Each log As Logzeile In m_LogsView
            log.ValueEndInDB()
        Next
    End Sub


    ''' <summary>
    ''' One-shot timer for the stop delay; its interval is set from the trigger's Nachlauf in
    ''' OnTriggerStopp.
    ''' </summary>
    Private WithEvents m_timerTriggerEnd As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Arms the trigger: records the arming time, collects the longest start pre-run of all entries
    ''' with an active start trigger, and subscribes to every entry's trigger events; without any
    ''' active start trigger it only shows a message.
    ''' </summary>
    Private Sub BeginTrigger()
        If m_bTriggerAngewaehlt Then
            Exit Sub
        End If

        Dim bTriggerAktiv As Boolean = False
        ' The largest EinVorlauf wins, so with pre-runs of 5 s and 30 s every entry keeps 30 s of
        ' history before a start.
        m_nTriggerVorlaufsek = 0

        For Each log As Logzeile In m_LogsView
            If log.Trigger.EinAktiv Then
                If log.Trigger.EinVorlauf > m_nTriggerVorlaufsek Then
                    m_nTriggerVorlaufsek = log.Trigger.EinVorlauf
                End If

                bTriggerAktiv = True
            End If
        Next

        If Not bTriggerAktiv Then
            MessageBox.Show(My.Resources.Es_sind_keine_Trigger_vorhanden & vbCrLf &
                            My.Resources.Bitte_erfassen_Sie_mindestens_einen_Starttrigger,
                            My.Resources.Trigger_fehlt,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
            Return
        End If

        ' Trigger einschalten
        m_bTriggerAngewaehlt = True

        ' This time marks the beginning of the waiting phase; values stored from here on are
        ' deleted later unless they fall inside a trigger window.
        m_dateTriggerBegin = Now

        For Each log As Logzeile In m_LogsView
            log.BeginTrigger(m_dateTriggerBegin, m_nTriggerVorlaufsek)
            AddHandler log.Trigger.TriggerStart, AddressOf OnTriggerStart
            AddHandler log.Trigger.TriggerStopp, AddressOf OnTriggerStopp
        Next

        'Trigger ist Online. Farben anpassen
        btStart.BackColor = System.Drawing.Color.LightGray
        btStartTrigger.BackColor = System.Drawing.Color.Green

        AufzeichnenToolStripMenuItem.Checked = False
        AufzeichnenTriggerToolStripMenuItem.Checked = True
    End Sub

    ''' <summary>
    ''' Disarms the trigger: closes a running window, detaches the handlers, lets each entry end its
    ''' trigger and then deletes stored values from the arming time to one second after now.
    ''' </summary>
    Private Sub EndTrigger()
        If Not m_bTriggerAngewaehlt Then
            Exit Sub
        End If

        ' A running window is closed first, so that its data is kept and the deletion below covers
        ' only the time after it.
        If m_bTriggerAktiv Then
            StoppTrigger()
        End If

        m_bTriggerAngewaehlt = False
        ' A pending stop delay is cancelled so that its tick cannot call StoppTrigger after
        ' disarming.
        m_timerTriggerEnd.Enabled = False

        Dim dateEnd As Date = Now

        For Each log As Logzeile In m_LogsView
            log.EndTrigger(dateEnd)
            RemoveHandler log.Trigger.TriggerStart, AddressOf OnTriggerStart
            RemoveHandler log.Trigger.TriggerStopp, AddressOf OnTriggerStopp
        Next

        ' Werte von offen gebliebenen Triggern löschen
        DBDeletePartWithoutNull(m_dateTriggerBegin, Now.AddSeconds(1))

        'Trigger ist Online. Farben zurücksetzen
        btStartTrigger.BackColor = System.Drawing.Color.LightGray
        If m_bAufzeichnen Then
            btStart.BackColor = System.Drawing.Color.Green
            AufzeichnenToolStripMenuItem.Checked = True
        End If
        AufzeichnenTriggerToolStripMenuItem.Checked = False
    End Sub

    ''' <summary>
    ''' Start of the current waiting phase; it is reset after each trigger window to 100 ms after
    ''' its stop.
    ''' </summary>
    Private m_dateTriggerBegin As Date        ' Datum des Beginns des Triggers
    Private m_nTriggerVorlaufsek As Integer    ' Vorlauf in Sekunden
    Private m_dateTriggerStart As Date        ' Startzeitpunkt des Triggers (nach Vorlaufzeit)

    ''' <summary>
    ''' Set while the trigger mode is armed; only EndTrigger clears it.
    ''' </summary>
    Private m_bTriggerAngewaehlt As Boolean   ' Trigger wurde ausgefühlt. Dauert bis Stopp von Hand
    ''' <summary>
    ''' Set between a trigger start and its stop, including any stop delay; StartTrigger returns
    ''' early while it is set.
    ''' </summary>
    Private m_bTriggerAktiv As Boolean        ' Trigger hat ausglöst und aufzeichnung dauert derzeit an

    Private Sub OnTriggerStart(Sender As Object, e As TriggerEvent)
        StartTrigger(e.Vorlauf)
    End Sub
    ''' <summary>
    ''' Opens a trigger window that begins _vorlauf seconds in the past, but not before the arming
    ''' time, so the pre-run keeps values that are already stored.
    ''' </summary>
    Private Sub StartTrigger(_vorlauf As Integer)
        ' Trigger starten
        If m_timerTriggerEnd.Enabled Then
            m_timerTriggerEnd.Enabled = False
            Return
        End If
        ' A running window keeps its start; a further start value only records inside it.
        If m_bTriggerAktiv Then Return

        ' For example, with arming at 10:00:00 and a start at 10:00:20 with 30 s pre-run, the
        ' window begins at 10:00:00 instead of 09:59:50.
        m_dateTriggerStart = Now.AddSeconds(_vorlauf * -1)
        If m_dateTriggerStart < m_dateTriggerBegin Then
            m_dateTriggerStart = m_dateTriggerBegin
        End If

        For Each log As Logzeile In m_LogsView
            log.StartTrigger(m_dateTriggerStart)
        Next

        btStartTrigger.BackColor = Color.LightGreen
        m_bTriggerAktiv = True
    End Sub
    Private Sub OnTriggerStopp(Sender As Object, e As TriggerEvent)
        ' Nachlauf is in seconds and the timer needs milliseconds, so 5 s gives an interval of
        ' 5000; with 0 the window closes at once.
        If e.Nachlauf > 0 Then
            ' Stoppverzögerung starten
            m_timerTriggerEnd.Interval = e.Nachlauf * 1000
            m_timerTriggerEnd.Enabled = True
            Return
        End If

        StoppTrigger()
    End Sub
    Private Sub TimerTriggerEnd_Tick(sender As Object, e As EventArgs) Handles m_timerTriggerEnd.Tick
        ' The timer is disabled before stopping, so it fires once per delay.
        m_timerTriggerEnd.Enabled = False

        StoppTrigger()
    End Sub
    ''' <summary>
    ''' Closes the running trigger window: values from the waiting phase up to the window start are
    ''' deleted, and a new waiting phase begins just after now.
    ''' </summary>
    Private Sub StoppTrigger()
        If m_bTriggerAktiv Then
            ' Reste löschen
            If m_dateTriggerBegin < m_dateTriggerStart Then
                DBDeletePartWithoutNull(m_dateTriggerBegin, m_dateTriggerStart.AddMilliseconds(-100))
            End If

            ' neue Begin date. Wird der leztzwert ein bischen verschoben
            m_dateTriggerBegin = Now.AddMilliseconds(100)

            For Each log As Logzeile In m_LogsView
                log.StoppTrigger(m_dateTriggerBegin)
            Next

            m_bTriggerAktiv = False

            ' The button returns to the armed colour while the trigger stays armed, and to grey
            ' otherwise.
            If m_bTriggerAngewaehlt Then
                btStartTrigger.BackColor = System.Drawing.Color.Green
            Else
                btStartTrigger.BackColor = System.Drawing.Color.LightGray
            End If
        End If
    End Sub

    ''' <summary>
    ''' Set while a listener exists; WaitForClients clears it after its loop ends, which lets
    ''' StartServer run again.
    ''' </summary>
    Private m_Server As TcpListener = Nothing
    Private m_thread As Task = Nothing
    Private m_tokenSource As CancellationTokenSource

    ''' <summary>
    ''' Listens on all local interfaces on the port m_parameter.ServerPort. It returns False while
    ''' m_Server is still assigned or when the listener cannot start.
    ''' </summary>
    Private Function StartServer() As Boolean
        Dim intPort As Integer = m_parameter.ServerPort

        If m_Server IsNot Nothing Then
            Return False
        End If

        Try

            Dim ipAdresse As IPAddress = IPAddress.Any

            m_Server = New TcpListener(ipAdresse, intPort)

            m_Server.Start()

            AddMessage(My.Resources.Serverdienst_gestartet & " (" & ipAdresse.ToString & ":" & intPort & ")")

            m_tokenSource = New System.Threading.CancellationTokenSource
            m_thread = Task.Factory.StartNew(Sub() WaitForClients(m_tokenSource),
                                             m_tokenSource)

        Catch ex As Exception
            m_Server = Nothing
            AddError(My.Resources.Fehler_beim_Starten_des_Servers + ": " + ex.ToString)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Polls the listener once a second and starts a ServerThread for each accepted client; the
    ''' loop ends on cancellation, after which the listener is stopped and released.
    ''' </summary>
    Private Sub WaitForClients(cts As CancellationTokenSource)
        Dim token As CancellationToken = cts.Token

        Try
            Dim intClientNr As Integer = 0

            Do
                ' Pending is tested before accepting, so AcceptTcpClient never blocks and
                ' cancellation is noticed within about one second.
                If m_Server.Pending Then
                    Dim client As TcpClient = m_Server.AcceptTcpClient

                    intClientNr += 1

                    AddMessage(My.Resources.Client_Nr & " " & intClientNr & ": " & My.Resources.Verbindung_aufgebaut)

                    Dim threadClient As New ServerThread
                    ' The same token source goes to each client thread, so one Cancel stops the
                    ' accept loop and is also handed to every client thread.
                    threadClient.Start(Me, client, intClientNr, cts)
                    ' Client threads report through NewMessage; AddText marshals those calls to
                    ' the UI thread.
                    AddHandler threadClient.NewMessage, AddressOf NewMessage

                Else
                    System.Threading.Thread.Sleep(1000)
                End If
            Loop Until token.IsCancellationRequested

            m_Server.Stop()
            m_Server = Nothing

            AddMessage(My.Resources.Serverdienst_beendet)

        Catch ex As Exception
            AddError(My.Resources.Fehler_beim_Warten_auf_Clients + ":  " + ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Only requests cancellation; the listener itself is stopped later by WaitForClients, so
    ''' m_Server stays assigned until that loop ends.
    ''' </summary>
    Private Sub StoppServer()
        ' thread abbrechen
        Try
            m_tokenSource.Cancel()
        Catch ex As Exception
            AddError(My.Resources.Verbindung_konnte_nicht_korrekt_geschlossen_werden + ": " + ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Set by every single value change while recording and by recording start and stop;
    ''' GetServerMessage rebuilds the XML while it is set.
    ''' </summary>
    Private m_bValueForServerChanged As Boolean = False
    Private Sub OnValueSingleChange(Sender As Object, e As ValueSingleChangeEvent)
        m_bValueForServerChanged = True
    End Sub
    Private m_strMessage As String = Nothing
    ''' <summary>
    ''' Returns the cached XML text, which is rebuilt when a value changed, when the caller asks for
    ''' it, or on the first call.
    ''' </summary>
    Public Function GetServerMessage(Optional _bRebuild As Boolean = False) As String
        If m_bValueForServerChanged Or _bRebuild Or m_strMessage Is Nothing Then
            BuildServerMessage()
        End If

        Return m_strMessage
    End Function
    ''' <summary>
    ''' Builds the client message: root element with product, version and file version 1, a General
    ''' block with the company and the config path, and a Now element with the time and the
    ''' recording flag to which every active entry adds its values.
    ''' </summary>
    Private Sub BuildServerMessage()
        Dim iFileVersion As Integer = 1

        Dim xmlFile As New XElement("spslogm",
                                    New XAttribute("anlage", My.Application.Info.ProductName),
                                    New XAttribute("version", My.Application.Info.Version),
                                    New XAttribute("fileversion", iFileVersion),
                                    ""
                                    )

        Dim xmlGeneral As New XElement("General")
        xmlFile.Add(xmlGeneral)
        xmlGeneral.Add(New XElement("Firma", m_parameter.Firma))
        xmlGeneral.Add(New XElement("Einstellungsdatei", m_ConfigFileName))

        ' aktuelle Werte
        Dim xmlNow As New XElement("Now",
                                    New XAttribute("datum", Now),
                                    New XAttribute("online", m_bAufzeichnen)
                                    )
        xmlFile.Add(xmlNow)
        For Each log As Logzeile In m_LogsView
            log.AddServerMessage(xmlNow)
        Next

        ' Message bauen
        Try
            m_strMessage = xmlFile.ToString
        Catch ex As Exception
            AddError("Error BuildServerMessage: " & ex.ToString)
        End Try

        m_strMessage = xmlFile.ToString
    End Sub

#Region "Konfiguration Laden und Speichern"

    ''' <summary>
    ''' Disconnects the plant, then reads the file as version 1; during that read DeserializeMoreXML
    ''' rebuilds the entry list and the chart before the dialogs get the new connection values.
    ''' </summary>
    Private Function KonfigurationLaden(strFileName As String) As Boolean


        Dim intFileVersionRead As Integer = 0
        VisMaster.AnlageEinAus(False, False)

        If m_parameter.DeserializeXML(strFileName, 1, intFileVersionRead) Then
            AddMessage(My.Resources.Datei + " '" + strFileName + "' " + My.Resources.geladen)

            RecentFileAdd(strFileName)
            RecentFileBuildMenu()

            m_ConfigFileName = strFileName
            SetTitel()

            KonfigurationVerteilen()

            Return True
        Else
            AddError(My.Resources.Datei + " '" + strFileName + "' " + My.Resources.konnte_nicht_geladen_werden)
            Return False
        End If
    End Function
    ''' <summary>
    ''' Saves the configuration when needed and returns whether the caller may go on: True when
    ''' nothing was pending, the user declined or the save succeeded, False on cancel or failure.
    ''' </summary>
    Private Function KonfigurationSpeichern(strFileName As String, bNachfragen As Boolean) As Boolean
        If Not m_bSaveNeed Then
            Return True
        End If

        If bNachfragen Then
            ' Frage soll Datei noch gespeichert werden
            Dim dr As DialogResult = MessageBox.Show(My.Resources.Aenderungen_speichern, My.Resources.Speichern, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If dr = Windows.Forms.DialogResult.Cancel Then
                Return False
            ElseIf dr = Windows.Forms.DialogResult.No Then
                m_bSaveNeed = False
                Return True
            End If
        End If
        ' Konfiguration speichern
        If String.IsNullOrWhiteSpace(strFileName) Then
            ' Without a file name the user chooses one; EinstellungenSpeichernAls calls this
            ' method again with the chosen path.
            Return EinstellungenSpeichernAls()
        End If

        ' The dialog values are copied into the parameters first, so the file holds the settings
        ' as last edited in the dialogs.
        KonfigurationSammeln()

        If m_parameter.SerializeXML(strFileName, 1) Then
            AddMessage(My.Resources.Datei + " '" + strFileName + "' " + My.Resources.gespeichert)

            RecentFileAdd(strFileName)
            RecentFileBuildMenu()

            m_ConfigFileName = strFileName
            SetTitel()

            m_bSaveNeed = False
            Return True
        Else
            AddError(My.Resources.Datei + " '" + strFileName + "' " + My.Resources.konnte_nicht_gespeichert_werden)
        End If

        Return False
    End Function
    ''' <summary>
    ''' Raised by m_parameter while writing; it appends Logger/LoggerElements with every configured
    ''' entry, inactive ones included.
    ''' </summary>
    Private Sub SerializeMoreXML(sender As Object, e As EinstellungEventArgs) Handles m_parameter.SerializeMoreXML
        Dim xmllogger As New XElement("Logger")
        e.Parent.Add(xmllogger)

        Dim xmlLoggerElements As New XElement("LoggerElements")
        xmllogger.Add(xmlLoggerElements)

        For Each log As Logzeile In m_Logs
            log.SerializeXML(xmlLoggerElements)
        Next
    End Sub
    Private Sub DeserializeMoreXML(sender As Object, e As EinstellungEventArgs) Handles m_parameter.DeserializeMoreXML
        ' Recording must stop before the list is replaced, because the groups still hold items of
        ' the old entries.
        AufzeichnungStop()
        m_Logs.Clear()

        Dim xmlLogger As XElement = e.Parent.Element("Logger")
        If xmlLogger IsNot Nothing Then
            Dim xmlLoggerElements As XElement = xmlLogger.Element("LoggerElements")
            If xmlLoggerElements IsNot Nothing Then
                For Each xmlLogEntry As XElement In xmlLoggerElements.Elements
                    If xmlLogEntry.Name = "Logzeile" Then
                        ' The id attribute must be present and numeric; CInt of a missing
                        ' attribute throws and aborts the load of the remaining entries.
                        Dim nId As Integer = CInt(xmlLogEntry.Attribute("id"))

                        Dim log As New Logzeile(nId)

                        If log.DeserializeXML(xmlLoggerElements) Then
                            m_Logs.Add(log)
                        Else
                            AddError("Error load logitem: " & log.ToString)
                        End If
                    End If
                Next
            End If
        End If

        ' The chart is rebuilt as part of the load, so the new entries appear before
        ' KonfigurationLaden returns.
        Build()
    End Sub

    ''' <summary>
    ''' Copies parameters into the OPC and SPS dialogs, the reverse of KonfigurationSammeln; both
    ''' must list the same fields, or a setting is lost on the next save.
    ''' </summary>
    Private Sub KonfigurationVerteilen()
        m_opcEinstellungen.p_strOPCServerPC = m_parameter.OPCServerPC
        m_opcEinstellungen.p_strOPCNamespace = m_parameter.OPCNamespace
        m_opcEinstellungen.p_strSPSVerbindung = m_parameter.OPCConnection

        m_spsEinstellungen.p_nSPSProtokoll = m_parameter.PLC_Protocol
        m_spsEinstellungen.p_strSPSIpAdress = m_parameter.PLC_IPAdresse
        m_spsEinstellungen.p_nSPSPort = m_parameter.PLC_Port
        m_spsEinstellungen.p_nMpiPC = m_parameter.PLC_MpiPC
        m_spsEinstellungen.p_nMpiSPS = m_parameter.PLC_MpiPLC
        m_spsEinstellungen.p_nMpiSpeed = m_parameter.PLC_MpiSpeed
        m_spsEinstellungen.p_nSPSRack = m_parameter.PLC_Rack
        m_spsEinstellungen.p_nSPSSlot = m_parameter.PLC_Slot
        m_spsEinstellungen.p_nSPSTimeout = m_parameter.PLC_Timeout
        m_spsEinstellungen.p_nSPSIntervall = m_parameter.PLC_Intervall

        m_spsEinstellungen.p_bLivebit = m_parameter.LivebitOn
        m_spsEinstellungen.p_strLivebitAdress = m_parameter.LivebitAdress

        m_spsEinstellungen.p_bReconnect = m_parameter.Reconnect
    End Sub
    Private Sub KonfigurationSammeln()
        m_parameter.OPCServerPC = m_opcEinstellungen.p_strOPCServerPC
        m_parameter.OPCNamespace = m_opcEinstellungen.p_strOPCNamespace
        m_parameter.OPCConnection = m_opcEinstellungen.p_strSPSVerbindung

        m_parameter.PLC_Protocol = m_spsEinstellungen.p_nSPSProtokoll
        m_parameter.PLC_IPAdresse = m_spsEinstellungen.p_strSPSIpAdress
        m_parameter.PLC_Port = m_spsEinstellungen.p_nSPSPort
        m_parameter.PLC_MpiPC = m_spsEinstellungen.p_nMpiPC
        m_parameter.PLC_MpiPLC = m_spsEinstellungen.p_nMpiSPS
        m_parameter.PLC_MpiSpeed = m_spsEinstellungen.p_nMpiSpeed
        m_parameter.PLC_Rack = m_spsEinstellungen.p_nSPSRack
        m_parameter.PLC_Slot = m_spsEinstellungen.p_nSPSSlot
        m_parameter.PLC_Timeout = m_spsEinstellungen.p_nSPSTimeout
        m_parameter.PLC_Intervall = m_spsEinstellungen.p_nSPSIntervall

        m_parameter.LivebitOn = m_spsEinstellungen.p_bLivebit
        m_parameter.LivebitAdress = m_spsEinstellungen.p_strLivebitAdress

        m_parameter.Reconnect = m_spsEinstellungen.p_bReconnect
    End Sub
#End Region

#Region "ImportExportXML"
    ''' <summary>
    ''' Exports the whole table to an XML file named after the configuration with a "_yyyyMMdd_HHmm"
    ''' suffix, after flushing the current values while recording.
    ''' </summary>
    Private Sub ExportDB()
        Dim saveFileDialog1 As New SaveFileDialog()
        saveFileDialog1.CheckPathExists = True
        Dim datumString As String = Date.Now.ToString("yyyyMMdd_HHmm")
        saveFileDialog1.FileName = IO.Path.GetFileNameWithoutExtension(m_ConfigFileName) & "_" & datumString
        If m_ConfigFileName <> "" Then saveFileDialog1.InitialDirectory = IO.Path.GetDirectoryName(m_ConfigFileName)
        saveFileDialog1.DefaultExt = "*.xml"
        saveFileDialog1.Filter = My.Resources.XML_Dateien_Filter

        If saveFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel Then
            ' Letzten Log einschreiben
            If m_bAufzeichnen Then
                ' Current values are written first so that the export includes the most recent
                ' readings.
                For Each log As Logzeile In m_LogsView
                    log.ValueInDB()
                Next
            End If
            ' Daten einschreiben
            AddMessage(My.Resources.Exportieren_laeuft)
            Me.Cursor = Cursors.WaitCursor
            If SerializeXML_DB(saveFileDialog1.FileName, 1) Then
                AddMessage(My.Resources.Daten_erfolgreich_exportiert & "! (" & DBGetCount() & " " & My.Resources.Werte & ")")
            Else
                AddError(My.Resources.Fehler_beim_Exportieren_von_Daten & ": " & saveFileDialog1.FileName & " " & My.Resources.konnte_nicht_gespeichert_werden)
            End If
            Me.Cursor = Cursors.Default

            saveFileDialog1 = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Replaces the whole table with the rows of an XML export and rebuilds the chart; with
    ''' existing rows the user must confirm first.
    ''' </summary>
    Private Sub ImportDB()
        Dim nAnz As Integer = DBGetCount()
        If nAnz <> 0 Then
            If MessageBox.Show(My.Resources.Bestehende_Daten_ueberschreiben & "." & vbCrLf & nAnz & " " & My.Resources.Werte_werden_geloescht & ".",
                                My.Resources.Warnung,
                                MessageBoxButtons.YesNo,
                                MessageBoxIcon.Exclamation) = System.Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
        End If

        Dim openFileDialog1 As New OpenFileDialog()
        openFileDialog1.CheckFileExists = True
        openFileDialog1.CheckPathExists = True
        openFileDialog1.DefaultExt = "*.xml"
        openFileDialog1.Filter = My.Resources.XML_Dateien_Filter

        If openFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel Then
            ' Existing rows are deleted as soon as a file is chosen, before the file is read.
            DBDeleteAll()
            ' Daten einlesen
            AddMessage(My.Resources.Daten_geloescht_Importieren_laeuft)
            Me.Cursor = Cursors.WaitCursor
            Dim intFileversionLoad As Integer
            Dim bResult As Boolean = DeserializeXML_DB(openFileDialog1.FileName, 1, intFileversionLoad)
            Me.Cursor = Cursors.Default
            If bResult Then
                AddMessage(My.Resources.Daten_erfolgreich_importiert & "! (" & DBGetCount() & " " & My.Resources.Werte & ")")
            Else
                AddError(My.Resources.Fehler_beim_Importieren_von_Daten & ": " & openFileDialog1.FileName & " " & My.Resources.konnte_nicht_geladen_werden)
            End If

            openFileDialog1 = Nothing

            Build()
        End If
    End Sub
    ''' <summary>
    ''' Deletes all stored values after confirmation; while recording, the current values are
    ''' written again so the running series keeps a starting point.
    ''' </summary>
    Private Sub DeleteDB()
        Dim nAnz As Integer = DBGetCount()

        ' Alle Daten von DB löschen?
        If MessageBox.Show(My.Resources.Aufgezeichnete_Daten_wirklich_loeschen & vbCrLf & nAnz & " " & My.Resources.Werte_werden_geloescht & ".",
                            My.Resources.Loeschen,
                           MessageBoxButtons.YesNo,
                           MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            Me.Cursor = Cursors.WaitCursor
            Dim bResult As Boolean = DBDeleteAll()
            Me.Cursor = Cursors.Default

            If bResult Then
                AddMessage(My.Resources.Alle_Logdaten_geloescht + " (" & nAnz & My.Resources.Werte & ")")
                If m_bAufzeichnen Then
                    For Each log As Logzeile In m_LogsView
                        log.ValueInDB()
                    Next
                End If
            Else
                AddError(My.Resources.Fehler_beim_Loeschen_der_Logdaten)
            End If

            UpdateChart(True)
        End If
    End Sub



    ''' <summary>
    ''' Writes the export file: the same root element and General block as the server message, plus
    ''' DB_Daten holding the T_Logger rows; a failed table read returns False before anything is
    ''' saved.
    ''' </summary>
    Private Function SerializeXML_DB(FileName As String, FileVersion As Integer) As Boolean
        Dim bResult As Boolean = True

        Dim xmlFile As XDocument = New XDocument

        Dim xmlMain As New XElement("spslogm",
                                New XAttribute("anlage", My.Application.Info.ProductName),
                                New XAttribute("version", My.Application.Info.Version),
                                New XAttribute("fileversion", FileVersion),
                                ""
                                )
        xmlFile.Add(xmlMain)

        ' Allgemeine Daten
        Dim xmlGeneral As New XElement("General")
        xmlMain.Add(xmlGeneral)
        xmlGeneral.Add(New XElement("Firma", m_parameter.Firma))
        xmlGeneral.Add(New XElement("Einstellungsdatei", IO.Path.GetFileName(m_ConfigFileName)))

        Dim xmlLogDB As New XElement("DB_Daten")
        xmlMain.Add(xmlLogDB)

        ' Daten Speichern
        ' DB_Daten
        If Not SerializeXML_T_Logger(xmlLogDB) Then
            MessageBox.Show(My.Resources.Fehler_beim_Speichern_der_Datei, My.Resources.Fehler, MessageBoxButtons.OK, MessageBoxIcon.Error)
            AddError(My.Resources.Fehler_beim_Speichern_der_Daten_aus_der_Tabelle_T_Logger)
            Return False
        End If

        Try
            ' Speichern
            xmlFile.Save(FileName)
        Catch ex As Exception
            MessageBox.Show(My.Resources.Fehler_beim_Speichern_der_Datei, My.Resources.Fehler, MessageBoxButtons.OK, MessageBoxIcon.Error)
            AddError(My.Resources.Fehler_beim_Speichern_der_Datei + ":  " + ex.Message)
            bResult = False
        End Try

        Return bResult
    End Function
    ''' <summary>
    ''' Reads an export file with DTD processing prohibited and no resolver, checks the root element
    ''' and version, and inserts the rows of DB_Daten; a missing DB_Daten still counts as success.
    ''' </summary>
    Private Function DeserializeXML_DB(FileName As String, Fileversion As Integer, ByRef FileversionLoad As Integer) As Boolean
        Dim bResult = True

        Try
            ' laden
            Dim settings As New Xml.XmlReaderSettings()
            settings.DtdProcessing = Xml.DtdProcessing.Prohibit
            settings.XmlResolver = Nothing
            Dim xmlFile As XDocument
            Using reader As Xml.XmlReader = Xml.XmlReader.Create(FileName, settings)
                xmlFile = XDocument.Load(reader)
            End Using

            Dim xmlMain As XElement = xmlFile.Element("spslogm")
            If xmlMain IsNot Nothing Then
                Dim version As XAttribute = xmlMain.Attribute("fileversion")
                If version IsNot Nothing Then FileversionLoad = CInt(version)

                If version IsNot Nothing Then
                    ' Versions up to one above the expected value load without a question; with
                    ' version 1 expected, a file of version 2 loads directly and version 3 needs
                    ' confirmation.
                    If CInt(version) > Fileversion + 1 Then
                        If MessageBox.Show(My.Resources.Dateiversion_ist_unterschiedlich & "." & vbCrLf & My.Resources.Erwartete_Version & ": " & Fileversion & vbCrLf & My.Resources.Version_der_Datei & ": " & version.Value.ToString & vbCrLf & vbCrLf & My.Resources.Trotzdem_laden,
                                           My.Resources.Warnung,
                                           MessageBoxButtons.YesNo,
                                           MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                            bResult = False
                        End If
                    End If
                End If
            Else
                MessageBox.Show(My.Resources.Datei_kann_nicht_geladen_werden & "." & vbCrLf & My.Resources.Falsches_Format, My.Resources.Fehler, MessageBoxButtons.OK, MessageBoxIcon.Error)
                bResult = False
            End If

            ' Daten laden
            If bResult Then

                Dim xmlLogDB As XElement = xmlMain.Element("DB_Daten")
                If xmlLogDB IsNot Nothing Then
                    bResult = DeserializeXML_T_Logger(xmlLogDB)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(My.Resources.Fehler_beim_Laden_der_Datei, My.Resources.Fehler, MessageBoxButtons.OK, MessageBoxIcon.Error)
            AddError(My.Resources.Fehler_beim_Laden_der_Datei + ": " + ex.Message)
            bResult = False
        End Try

        Return bResult
    End Function


    ''' <summary>
    ''' Reads all rows into memory through a new context. The date format with milliseconds and the
    ''' invariant-culture value must match DeserializeXML_T_Logger. A missing value is written as
    ''' an empty string.
    ''' </summary>
    Private Function SerializeXML_T_Logger(parent As XElement) As Boolean
        Dim xmlMain As New XElement("T_Logger")          'Name der Tablle
        parent.Add(xmlMain)

        Try
            ' A new context reads the table, and the whole table is loaded into memory before the
            ' XML is built.
            Dim lst As List(Of T_Logger) = (From log As T_Logger In New ModelSPSCon1().T_Logger
                                        Select log).ToList

            For Each item As T_Logger In lst
                Dim xmlLog As XElement = <TabItem adresse=<%= item.Adresse %> datum=<%= item.Datum.ToString("yyyy-MM-dd HH:mm:ss.fff") %> wert=<%= Convert.ToString(item.Wert, CultureInfo.InvariantCulture) %>/>

                xmlMain.Add(xmlLog)

            Next
        Catch ex As Exception
            AddError("Error in SerializeXML_T_Logger: " & ex.Message)
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Inserts rows through one parameterised SqlCe command instead of Entity Framework; the
    ''' parameters are created once with placeholder values and overwritten for each TabItem.
    ''' </summary>
    Private Function DeserializeXML_T_Logger(parent As XElement) As Boolean
        Dim xmlMain As XElement = parent.Element("T_Logger")
        If xmlMain IsNot Nothing Then
            Try
                Dim connectionstring As String = New ModelSPSCon1().Database.Connection.ConnectionString
                Using con As New SqlCeConnection(connectionstring)
                    Using cmd As New SqlCeCommand("INSERT INTO T_Logger(Adresse, Datum, Wert) VALUES(@adresse, @datum, @wert)", con)
                        con.Open()
                        cmd.Parameters.AddWithValue("@adresse", "")
                        cmd.Parameters.AddWithValue("@datum", 0)
                        cmd.Parameters.AddWithValue("@wert", DBNull.Value)

                        ' Einlesen
                        For Each xmlLog As XElement In xmlMain.Elements("TabItem")
                            Try

                                cmd.Parameters("@adresse").Value = xmlLog.@adresse
                                ' The format must equal the one in SerializeXML_T_Logger,
                                ' millisecond part included; a mismatch throws and skips that row.
                                cmd.Parameters("@datum").Value = DateTime.ParseExact(xmlLog.@datum, "yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces)

                                ' An empty or missing wert becomes NULL, the counterpart of a
                                ' missing value that the export writes as an empty string.
                                If xmlLog.@wert Is Nothing OrElse xmlLog.@wert = "" Then
                                    cmd.Parameters("@wert").Value = DBNull.Value
                                Else
                                    cmd.Parameters("@wert").Value = Convert.ToSingle(xmlLog.@wert, CultureInfo.InvariantCulture)
                                End If

                                cmd.ExecuteNonQuery()
                            Catch ex As Exception

                            End Try


                        Next
                    End Using
                End Using

            Catch ex As Exception
                AddError("Error in DeserializeXML_T_Logger: " & ex.Message)
                Return False
            End Try
        End If

        Return True
    End Function

#End Region

#Region "Menu und Konfigurationsdatei"
    ''' <summary>
    ''' The recent list keeps at most 11 paths.
    ''' </summary>
    Private Const MAX_RECENT_FILES As Integer = 11
    Private m_FileList As New List(Of String)


    ''' <summary>
    ''' Moves a path to the top of the stored list: the stored list is read, any equal entry
    ''' removed, the path inserted first and the list cut to 11 entries, for example from 12 down to
    ''' 11.
    ''' </summary>
    Private Sub RecentFileAdd(strNewFile As String)
        ' load aktuell list
        RecentFileLoad()

        ' delete if exits
        m_FileList.Remove(strNewFile)

        ' Add first
        m_FileList.Insert(0, strNewFile)

        ' Delete all over max files
        If m_FileList.Count > MAX_RECENT_FILES Then
            m_FileList.RemoveRange(MAX_RECENT_FILES, m_FileList.Count - MAX_RECENT_FILES)
        End If

        ' save List new
        RecentFileSave()
    End Sub
    ''' <summary>
    ''' Removes a path from the stored list; the menu is rebuilt separately by the caller.
    ''' </summary>
    Private Sub RecentFileRemove(strOldFile As String)
        RecentFileLoad()

        m_FileList.Remove(strOldFile)

        ' save List new
        RecentFileSave()
    End Sub

    ''' <summary>
    ''' First entry of the stored list, or an empty string when the list is empty.
    ''' </summary>
    Private Function RecentFileCurrent() As String
        RecentFileLoad()

        If m_FileList.Count > 0 Then
            Return m_FileList.First
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' The whole collection is replaced and saved in the user settings; errors are ignored, so the
    ''' list may simply not persist.
    ''' </summary>
    Private Sub RecentFileSave()
        Try
            With My.Settings
                .RecentFiles = New System.Collections.Specialized.StringCollection
                .RecentFiles.AddRange(m_FileList.ToArray)
                .Save()
            End With
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Reloads m_FileList from the settings on each call, so the helpers above always start from
    ''' the stored state.
    ''' </summary>
    Private Sub RecentFileLoad()
        m_FileList.Clear()

        Try
            With My.Settings
                If .RecentFiles IsNot Nothing Then
                    For Each strDatei As String In .RecentFiles
                        m_FileList.Add(strDatei)
                    Next
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Each menu item's text is the full path; RecentFileClick opens the file whose path equals
    ''' that text.
    ''' </summary>
    Private Sub RecentFileBuildMenu()
        RecentFileToolStripMenuItem.DropDownItems.Clear()

        For i As Integer = 0 To m_FileList.Count - 1
            Dim m As New ToolStripMenuItem(m_FileList(i), Nothing, AddressOf RecentFileClick)
            RecentFileToolStripMenuItem.DropDownItems.Add(m)
        Next
    End Sub
    Private Sub RecentFileClick(sender As Object, e As EventArgs)
        If TypeOf sender Is ToolStripItem Then
            Dim tsi As ToolStripItem = CType(sender, ToolStripItem)
            ' The current configuration is saved or discarded before the chosen file is loaded.
            If KonfigurationSpeichern(m_ConfigFileName, True) Then
                KonfigurationLaden(tsi.Text)
            End If
        End If
    End Sub

#End Region

    Private Sub AllesLöschenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AllesLöschenToolStripMenuItem.Click
        ListView1.Items.Clear()
    End Sub

    Private Sub ImHintergrundToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImHintergrundToolStripMenuItem.Click
        ImHintergrundToolStripMenuItem.Checked = Not ImHintergrundToolStripMenuItem.Checked
    End Sub

    Private Sub DebugAusgabeEinschaltenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DebugAusgabeEinschaltenToolStripMenuItem.Click
        DebugAusgabeEinschaltenToolStripMenuItem.Checked = Not DebugAusgabeEinschaltenToolStripMenuItem.Checked
    End Sub

    Private Sub InLogDateiSpeichernToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InLogDateiSpeichernToolStripMenuItem.Click
        Dim saveFileDialog1 As New SaveFileDialog
        saveFileDialog1.CheckPathExists = True
        saveFileDialog1.DefaultExt = "*.txt"
        saveFileDialog1.Filter = My.Resources.Text_CSV_Dateien_Filter

        If saveFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel Then
            Using sw As New IO.StreamWriter(saveFileDialog1.FileName)
                For i As Integer = 0 To ListView1.Items.Count - 1
                    Dim lvi As ListViewItem = ListView1.Items(i)
                    ' Each log line is written as time, tab, message.
                    sw.WriteLine(lvi.Text & vbTab & lvi.SubItems(1).Text)
                Next
            End Using

            saveFileDialog1 = Nothing
        End If
    End Sub

    Private Sub KopierenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KopierenToolStripMenuItem.Click
        ' Inhalt Zwischenablage
        If ListView1.SelectedItems.Count > 0 Then
            Dim SB As New Text.StringBuilder

            For Each item As ListViewItem In ListView1.SelectedItems
                SB.Append(item.SubItems(0).Text)
                SB.Append(vbTab)
                SB.Append(item.SubItems(1).Text)
                SB.Append(vbCrLf)
            Next

            ' Passing True keeps the text on the clipboard after the application exits.
            Clipboard.SetDataObject(SB.ToString(), True)
        End If
    End Sub

    Private Sub InZwischenablageKopierenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InZwischenablageKopierenToolStripMenuItem.Click
        ' Inhalt Zwischenablage
        If ListView1.Items.Count > 0 Then
            Dim SB As New Text.StringBuilder

            For Each item As ListViewItem In ListView1.Items
                SB.Append(item.SubItems(0).Text)
                SB.Append(vbTab)
                SB.Append(item.SubItems(1).Text)
                SB.Append(vbCrLf)
            Next

            Clipboard.SetDataObject(SB.ToString(), True)
        End If
    End Sub

    Private Delegate Sub DelegateAddText(message As String, textfarbe As Color)

    Public Enum Messagetyp
        Message
        Warning
        [Error]
        Debug
    End Enum

    ''' <summary>
    ''' Receives messages from the client threads and routes them by type; it may run on a worker
    ''' thread, which AddText handles.
    ''' </summary>
    Public Sub NewMessage(ByVal Sender As Object, ByVal e As TextMessageEventArgs)
        Add(e.message, e.typ)
    End Sub

    Public Sub Add(message As String, typ As Messagetyp)
        Select Case typ
            Case Messagetyp.Message
                AddMessage(message)

            Case Messagetyp.Warning
                AddWarning(message)

            Case Messagetyp.Debug
                AddDebug(message)

            ' Error and any other value fall through to AddError, so an unknown type is shown in
            ' red.
            Case Else
                AddError(message)

        End Select
    End Sub

    Public Sub AddMessage(message As String)
        AddText(message, Color.Black)
    End Sub
    Public Sub AddWarning(message As String)
        AddText(message, Color.Orange)
    End Sub
    Public Sub AddError(message As String)
        AddText(message, Color.Red)
    End Sub
    ''' <summary>
    ''' Debug lines are dropped unless debug output is switched on in the menu.
    ''' </summary>
    Public Sub AddDebug(message As String)
        If Not DebugAusgabeEinschaltenToolStripMenuItem.Checked Then
            Return
        End If

        AddText(message, Color.Blue)
    End Sub

    Public Sub Clear()
        ListView1.Items.Clear()
    End Sub

    Private Sub AddText(message As String, textfarbe As Color)
        ' Calls from server and client threads are marshalled to the UI thread with a blocking
        ' Invoke that re-enters this method.
        If ListView1.InvokeRequired Then
            Dim d As New DelegateAddText(AddressOf AddText)
            Invoke(d, New Object() {message, textfarbe})
        Else
            Dim lvi As New ListViewItem(Now.ToString)
            lvi.SubItems.Add(message)
            lvi.ForeColor = textfarbe

            ListView1.Items.Add(lvi)

            ' At most 10000 lines are kept; each new line beyond that removes the oldest.
            If ListView1.Items.Count > 10000 Then
                ListView1.Items.RemoveAt(0)
            End If

            ' With "in background" checked the list does not scroll, so the user can read older
            ' lines while new ones arrive.
            If Not ImHintergrundToolStripMenuItem.Checked Then
                lvi.EnsureVisible()
            End If
            ListView1.Refresh()
        End If
    End Sub

    '************************************************************************************************************
    ' Get und Set
    '************************************************************************************************************
    Private Function GetViewTimeSpan() As Integer
        ' Visible span in seconds: range value times the seconds of the chosen unit, for example
        ' 30 × 60 = 1800 s.
        Dim timeBase As Integer = CInt(cbZeitbereich.SelectedValue)

        Return Convert.ToInt32(tbBereich.Value) * timeBase
    End Function

    '************************************************************************************************************
    ' Hilsfunktionen
    '************************************************************************************************************

    Private Sub CheckLogItems()
        ' Walks backwards so RemoveAt does not shift entries that are still to be checked.
        For iLog As Integer = m_LogsView.Count - 1 To 0 Step -1
            If Not m_LogsView(iLog).Check Then
                m_LogsView.RemoveAt(iLog)
            End If
        Next
    End Sub
    Public Function GetParameter() As EinstellungParameter
        Return m_parameter
    End Function
    Private Sub SetTitel()
        ' The title shows the full config path, or the localised "no file" text when none is set.
        Dim strName As String = m_ConfigFileName
        If String.IsNullOrWhiteSpace(strName) Then
            strName = My.Resources.Keine_Datei
        End If

        Me.Text = strName + " - SPSLoggerXP"
    End Sub


End Class
