' Edits the settings of a connection to an SPS, keeping them in properties that are copied into
' the controls on load and read back from them on OK or before a test. Protocol and MPI speed are
' chosen from combo box entries of type EintragComboBox, each carrying a libnodave code that is
' matched against the stored property. The test button checks the entered configuration once with
' an SPSClient. The assistant button pings the IP address or uses the MPI address, then tries a
' fixed sequence of candidate settings until one SPSClient.CheckConnection call succeeds. Progress
' and results are written as coloured lines to ListViewOutput through AddText.
Imports System.Net

Public Class DialogEinstellungenSPS
    Inherits Form

#Region "Member"
    ''' <summary>
    ''' Protocol value that IsOPC and IsSPSDirect treat as an OPC server rather than a direct SPS
    ''' link.
    ''' </summary>
    Public Const OPCSERVER As Integer = 0
    ''' <summary>
    ''' Protocol value that IsSimuliert reports as simulated; since it is not OPCSERVER, IsSPSDirect
    ''' also returns True for it.
    ''' </summary>
    Public Const SIMULIERT As Integer = -1

    ''' <summary>
    ''' Holds a libnodave protocol code from the ComboBoxProtokoll entries, or OPCSERVER or
    ''' SIMULIERT.
    ''' </summary>
    Private _p_nSPSProtokoll As Integer ' Kommunikations-Protokoll
    Private _p_strSPSIpAdress As String
    Private _p_nSPSPort As Integer ' Port-Nummer 102=Standard
    Private _p_nMpiPC As Integer ' MPI-Adresse des PC 
    Private _p_nMpiSPS As Integer ' MPI-Adresse der SPS (2=Standard)
    ''' <summary>
    ''' Holds a libnodave speed code; WriteValues selects the ComboBoxMpiSpeed entry with the same
    ''' ItemData.
    ''' </summary>
    Private _p_nMpiSpeed As Integer ' MPI-Speed
    Private _p_nSPSRack As Integer ' Rack-Adresse der SPS (Standard 0)
    Private _p_nSPSSlot As Integer ' Slot-Adresse der SPS. Default für isoTCP=2
    Private _p_nSPSTimeout As Integer ' Timeout IP-Transfer
    Private _p_nSPSIntervall As Integer ' Intervall in ms für das Einlesen
    Private _p_bLivebit As Boolean
    Private _p_strLivebitAdress As String
    Private _p_bReconnect As Boolean

    ''' <summary>
    ''' Set by Init so the combo entries and the list view column are created only once, even when
    ''' the Get functions call Init before the form loads.
    ''' </summary>
    Private bInit As Boolean = False
#End Region

#Region "Property"

    ''' <summary>
    ''' The properties carry the settings in and out of the dialog. WriteValues shows them on load.
    ''' ReadValues overwrites them on OK and at the start of both test buttons, so a later Cancel
    ''' does not undo changes made by a test or by the assistant.
    ''' </summary>
    Public Property p_nSPSProtokoll() As Integer
        Get
            Return _p_nSPSProtokoll
        End Get
        Set(value As Integer)
            _p_nSPSProtokoll = value
        End Set
    End Property

    Public Property p_strSPSIpAdress() As String
        Get
            Return _p_strSPSIpAdress
        End Get
        Set(value As String)
            _p_strSPSIpAdress = value
        End Set
    End Property

    Public Property p_nSPSPort() As Integer
        Get
            Return _p_nSPSPort
        End Get
        Set(value As Integer)
            _p_nSPSPort = value
        End Set
    End Property

    Public Property p_nMpiPC() As Integer
        Get
            Return _p_nMpiPC
        End Get
        Set(value As Integer)
            _p_nMpiPC = value
        End Set
    End Property

    Public Property p_nMpiSPS() As Integer
        Get
            Return _p_nMpiSPS
        End Get
        Set(value As Integer)
            _p_nMpiSPS = value
        End Set
    End Property

    Public Property p_nMpiSpeed() As Integer
        Get
            Return _p_nMpiSpeed
        End Get
        Set(value As Integer)
            _p_nMpiSpeed = value
        End Set
    End Property

    Public Property p_nSPSRack() As Integer
        Get
            Return _p_nSPSRack
        End Get
        Set(value As Integer)
            _p_nSPSRack = value
        End Set
    End Property

    Public Property p_nSPSSlot() As Integer
        Get
            Return _p_nSPSSlot
        End Get
        Set(value As Integer)
            _p_nSPSSlot = value
        End Set
    End Property

    Public Property p_nSPSTimeout() As Integer
        Get
            Return _p_nSPSTimeout
        End Get
        Set(value As Integer)
            _p_nSPSTimeout = value
        End Set
    End Property

    Public Property p_nSPSIntervall() As Integer
        Get
            Return _p_nSPSIntervall
        End Get
        Set(value As Integer)
            _p_nSPSIntervall = value
        End Set
    End Property

    Public Property p_bLivebit() As Boolean
        Get
            Return _p_bLivebit
        End Get
        Set(value As Boolean)
            _p_bLivebit = value
        End Set
    End Property

    Public Property p_strLivebitAdress() As String
        Get
            Return _p_strLivebitAdress
        End Get
        Set(value As String)
            _p_strLivebitAdress = value
        End Set
    End Property

    Public Property p_bReconnect() As Boolean
        Get
            Return _p_bReconnect
        End Get
        Set(value As Boolean)
            _p_bReconnect = value
        End Set
    End Property

#End Region

#Region "Init-Daten"

    ''' <summary>
    ''' Init must run before WriteValues, because WriteValues can only select combo entries that
    ''' Init has added.
    ''' </summary>
    Private Sub Dialog_Load(sender As Object, e As EventArgs) Handles Me.Load
        Init()
        WriteValues()
    End Sub

    Private Sub DialogEinstellungenSPS_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Clears the log at each showing, so messages from an earlier session are not shown again.
        ListViewOutput.Items.Clear()
    End Sub

    Private Sub Init()
        If bInit Then Exit Sub
        InitProtokoll()
        InitMpiSpeed()

        ' Clear on a ListView removes the columns as well as the items; the single column is then
        ' added again and the header is hidden.
        ListViewOutput.Clear()
        ListViewOutput.Columns.Add("Ausgabe", -2, HorizontalAlignment.Left)
        ListViewOutput.HeaderStyle = ColumnHeaderStyle.None

        bInit = True
    End Sub

#End Region

#Region "Werte einlesen"

    Private Sub ReadValues()
        ' WriteValues only selects an entry whose ItemData equals the stored value. A stored
        ' value with no entry, such as SIMULIERT, stays as it is.
        If ComboBoxProtokoll.SelectedIndex <> -1 Then p_nSPSProtokoll = CInt(ComboBoxProtokoll.Items(ComboBoxProtokoll.SelectedIndex).ItemData)
        ' Unlike the protocol combo, this line indexes the selection directly, so it relies on
        ' WriteValues having selected a speed entry.
        p_nMpiSpeed = CInt(ComboBoxMpiSpeed.Items(ComboBoxMpiSpeed.SelectedIndex).ItemData)
        p_strSPSIpAdress = TextBoxIpAdress.Text.Trim
        ' TryParse writes through the property; text that does not parse, including an empty box,
        ' stores 0.
        If Not Integer.TryParse(TextBoxPort.Text, p_nSPSPort) Then p_nSPSPort = 0
        If Not Integer.TryParse(TextBoxMpiPC.Text, p_nMpiPC) Then p_nMpiPC = 0
        If Not Integer.TryParse(TextBoxMpiSPS.Text, p_nMpiSPS) Then p_nMpiSPS = 0
        If Not Integer.TryParse(TextBoxCPURack.Text, p_nSPSRack) Then p_nSPSRack = 0
        If Not Integer.TryParse(TextBoxCpuSlot.Text, p_nSPSSlot) Then p_nSPSSlot = 0
        If Not Integer.TryParse(TextBoxTimeout.Text, p_nSPSTimeout) Then p_nSPSTimeout = 0
        If Not Integer.TryParse(TextBoxIntervall.Text, p_nSPSIntervall) Then p_nSPSIntervall = 0

        p_bLivebit = cbLivebit.Checked
        p_strLivebitAdress = tbLivebit.Text.Trim
        p_bReconnect = cbReconnect.Checked
    End Sub

    Private Sub WriteValues()
        TextBoxIpAdress.Text = p_strSPSIpAdress
        ' The numeric properties are assigned to Text by implicit conversion, so 102 is shown as
        ' "102".
        TextBoxPort.Text = p_nSPSPort
        TextBoxMpiPC.Text = p_nMpiPC
        TextBoxMpiSPS.Text = p_nMpiSPS
        TextBoxCPURack.Text = p_nSPSRack
        TextBoxCpuSlot.Text = p_nSPSSlot
        TextBoxTimeout.Text = p_nSPSTimeout
        TextBoxIntervall.Text = p_nSPSIntervall
        cbLivebit.Checked = p_bLivebit
        tbLivebit.Text = p_strLivebitAdress
        cbReconnect.Checked = p_bReconnect

        ' Items are Objects, so ItemData is read by late binding. When no entry matches, the
        ' previous selection is kept.
        For Each Item In ComboBoxProtokoll.Items
            If Item.ItemData = p_nSPSProtokoll Then
                ComboBoxProtokoll.SelectedItem = Item
                Exit For
            End If
        Next

        For Each Item In ComboBoxMpiSpeed.Items
            If Item.ItemData = p_nMpiSpeed Then
                ComboBoxMpiSpeed.SelectedItem = Item
                Exit For
            End If
        Next
    End Sub

#End Region

#Region "Ok / Abbrechen"

    Private Sub bOK_Click(sender As Object, e As EventArgs) Handles bOK.Click
        ' Reading the controls comes before setting the result, so the caller sees the edited
        ' values once the dialog returns OK.
        ReadValues()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub bCancel_Click(sender As Object, e As EventArgs) Handles bCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

#Region "Protokoll"

    ' Einträge für Protokoll-Combobox
    Private Sub InitProtokoll()
        With ComboBoxProtokoll
            ' The first argument becomes ItemData, the value stored in p_nSPSProtokoll; the
            ' resource text is what the combo box shows through ToString.
            .Items.Add(New EintragComboBox(libnodave.daveProtoMPI, My.Resources.MPI_Protokoll))
            .Items.Add(New EintragComboBox(libnodave.daveProtoNLproMPI, My.Resources.MPI_Protokoll_mit_NetLinkPro))
            .Items.Add(New EintragComboBox(libnodave.daveProtoNLproDP, My.Resources.DP_Protokoll_mit_NetLinkPro))
            .Items.Add(New EintragComboBox(libnodave.daveProtoPPI, My.Resources.PPI_Protokoll))
            .Items.Add(New EintragComboBox(libnodave.daveProtoAS511, My.Resources.AS511_Protokoll))
            .Items.Add(New EintragComboBox(libnodave.daveProtoISOTCP, My.Resources.ISO_ueber_TCP))
            .Items.Add(New EintragComboBox(libnodave.daveProtoISOTCP243, My.Resources.ISO_ueber_TCP_CP243))
            .Items.Add(New EintragComboBox(libnodave.daveProtoS7online, My.Resources.S7_Online))
        End With
    End Sub

    ''' <summary>
    ''' Returns the display name of the stored protocol, or "Undef" when no entry has that code.
    ''' Init is called first so the entries exist even if the form was never loaded.
    ''' </summary>
    Public Function GetVerbindungsprotokoll() As String
        Init()
        For Each Item In ComboBoxProtokoll.Items
            If Item.ItemData = p_nSPSProtokoll Then
                Return Item.Name
            End If
        Next
        Return "Undef"
    End Function

#End Region

#Region "MPI-Speed"

    Private Sub InitMpiSpeed()
        With ComboBoxMpiSpeed
            .Items.Add(New EintragComboBox(libnodave.daveSpeed9k, "9.6 kBit/s"))
            .Items.Add(New EintragComboBox(libnodave.daveSpeed19k, "19.2 kBit/s"))
            .Items.Add(New EintragComboBox(libnodave.daveSpeed45k, "45.45 kBit/s"))
            .Items.Add(New EintragComboBox(libnodave.daveSpeed93k, "93.75 kBit/s"))
            .Items.Add(New EintragComboBox(libnodave.daveSpeed187k, "187.5 kBit/s"))
            .Items.Add(New EintragComboBox(libnodave.daveSpeed500k, "500 kBit/s"))
            .Items.Add(New EintragComboBox(libnodave.daveSpeed1500k, "1.5 MBit/s"))
        End With
    End Sub

    ''' <summary>
    ''' Works like GetVerbindungsprotokoll, but for p_nMpiSpeed and the speed entries.
    ''' </summary>
    Public Function GetMPISpeed() As String
        Init()
        For Each Item In ComboBoxMpiSpeed.Items
            If Item.ItemData = p_nMpiSpeed Then
                Return Item.Name
            End If
        Next
        Return "Undef"
    End Function

#End Region

#Region "Versch. Verbindung testen"

    ' für serielle Verbindung wird eine COM-Adresse benötigt
    Public Function IsSerial() As Boolean
        Return IsSerial(p_nSPSProtokoll)
    End Function
    Public Function IsSerial(ByVal nProtocol As Integer) As Boolean
        ' The three serial protocols; NetLinkPro variants are not included here because they go
        ' over IP.
        Return nProtocol = libnodave.daveProtoMPI Or
               nProtocol = libnodave.daveProtoPPI Or
               nProtocol = libnodave.daveProtoAS511
    End Function

    ' Für eine Verbindung zu einer SPS benötigt man eine MPI-Adresse der SPS
    ' Die MPI-Adresse des PC ist optional
    Public Function IsMpi() As Boolean
        Return IsMpi(p_nSPSProtokoll)
    End Function
    Public Function IsMpi(ByVal nProtocol As Integer) As Boolean
        ' The NetLinkPro protocols count as MPI and also as IP, so both IsMpi and IsIp return True
        ' for them.
        Return nProtocol = libnodave.daveProtoMPI Or
               nProtocol = libnodave.daveProtoS7online Or
               nProtocol = libnodave.daveProtoPPI Or
               nProtocol = libnodave.daveProtoNLpro Or
               nProtocol = libnodave.daveProtoNLproMPI Or
               nProtocol = libnodave.daveProtoNLproDP
    End Function

    ' Für eine IP-Verbindung wird eine IP-Adresse benötigt.
    Public Function IsIp() As Boolean
        Return IsIp(p_nSPSProtokoll)
    End Function
    Public Function IsIp(ByVal nProtocol As Integer) As Boolean
        Return nProtocol = libnodave.daveProtoISOTCP Or
               nProtocol = libnodave.daveProtoISOTCP243 Or
               nProtocol = libnodave.daveProtoNLpro Or
               nProtocol = libnodave.daveProtoNLproMPI Or
               nProtocol = libnodave.daveProtoNLproDP
    End Function

    Public Function IsS7Online() As Boolean
        Return IsS7Online(p_nSPSProtokoll)
    End Function
    Public Function IsS7Online(ByVal nProtocol As Integer) As Boolean
        Return nProtocol = libnodave.daveProtoS7online
    End Function

    Public Function IsOPC() As Boolean
        Return p_nSPSProtokoll = OPCSERVER
    End Function

    ' prüft ob das Protokoll auf eine SPS passt. 
    ' dabei wird nicht zw. verschiedenen Libs unterschieden
    Public Function IsSPSDirect() As Boolean
        Return p_nSPSProtokoll <> OPCSERVER
    End Function

    Public Function IsSimuliert() As Boolean
        Return p_nSPSProtokoll = SIMULIERT
    End Function

    Private Sub btAssistent_Click(sender As Object, e As EventArgs) Handles btAssistent.Click
        ReadValues()
        Cursor = Cursors.WaitCursor
        ListViewOutput.Items.Clear()

        AddText(My.Resources.Verbindung_zur_SPS_herstellen, Color.Black)
        ' With neither an IP address nor an MPI address of the SPS, nothing is tried. When both
        ' are given, the IP branch wins and the MPI search is not run.
        If String.IsNullOrWhiteSpace(p_strSPSIpAdress) And p_nMpiSPS = 0 Then
            AddText(My.Resources.Geben_Sie_die_IP_Adresse_und_oder_die_MP_Adresse_an, Color.Orange)
            AddText(My.Resources.und_versuchen_Sie_es_erneut, Color.Orange)

        ElseIf Not String.IsNullOrWhiteSpace(p_strSPSIpAdress) Then
            Dim myIP As IPAddress = Nothing
            ' The text must parse as an IP address before any network traffic; a host name is
            ' rejected here.
            If IPAddress.TryParse(p_strSPSIpAdress, myIP) Then
                AddText(My.Resources.Ping_zu_Adresse & " " & p_strSPSIpAdress, Color.Black)
                Try
                    If My.Computer.Network.Ping(p_strSPSIpAdress) Then
                        AddText(My.Resources.IP_Adresse & " " & p_strSPSIpAdress & " " & My.Resources.konnte_erreicht_werden, Color.Green)
                        ' FindIPConnection only runs after a successful ping. On success,
                        ' WriteValues shows the settings the search found.
                        If FindIPConnection() Then
                            AddText(My.Resources.Verbindung_zur_SPS_konnte_hergestellt_werden, Color.Green)
                            AddText(My.Resources.Parameter_wurden_konfiguriert, Color.Green)
                            WriteValues()
                        Else
                            AddText(My.Resources.Keine_passende_Konfiguration_gefunden, Color.Red)
                        End If
                    Else
                        AddText(My.Resources.Ping_zu_Adresse & " " & p_strSPSIpAdress & " " & My.Resources.konnte_nicht_erreicht_werden, Color.Red)
                    End If
                Catch ex As Exception When TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is NetworkInformation.PingException
                    ' Ping throws when no network is available. This is reported rather than
                    ' treated as an unreachable address. Errors of the search itself are not caught here.
                    AddText(My.Resources.Es_ist_keine_Netzwerkverbindung_verfügbar, Color.Red)
                End Try

            Else
                AddText(My.Resources.Ungueltige_IP_Adresse, Color.Red)
            End If

        ElseIf p_nMpiSPS <> 0 Then
            ' The serial search runs only when no IP address was entered and the MPI address of
            ' the SPS is not 0.
            If FindCOMConnection() Then
                AddText(My.Resources.Verbindung_zur_SPS_konnte_hergestellt_werden, Color.Green)
                AddText(My.Resources.Parameter_wurden_konfiguriert, Color.Green)
                WriteValues()
            Else
                AddText(My.Resources.Keine_passende_Konfiguration_gefunden, Color.Red)
            End If
        End If

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Probes TCP port 7777 for a NetLinkPro adapter, then port 102 for a direct ISO-over-TCP link.
    ''' Each candidate is written into the properties before sps.CheckConnection is called, and the
    ''' first success returns True with those values kept. On failure the properties hold the last
    ''' candidate tried, while the controls still show what the user entered.
    ''' </summary>
    Private Function FindIPConnection() As Boolean
        Dim IPOpen As Boolean = False
        ' The client is given this dialog, and the properties are changed between its
        ' CheckConnection calls. This client has no NewMessage handler, so its messages do not
        ' appear in the log during the search.
        Dim sps As New SPSClient(Me)
        AddText(My.Resources.Die_Verbindungssuche_kann_mehrere_Minuten_dauern, Color.Black)

        '------------ NLPro --------------------
        If CheckPort(p_strSPSIpAdress, 7777) Then
            IPOpen = True
            AddText(My.Resources.Verbindung_ueber_NetLinkPro_Adapter_suchen, Color.Black)

            p_nSPSProtokoll = libnodave.daveProtoNLproMPI
            p_nSPSPort = 7777
            p_nSPSRack = 0 ' Rack-Adresse der SPS (Standard 0)
            p_nSPSSlot = 0
            p_nSPSTimeout = 5000000 ' Timeout IP-Transfer

            ' A missing or zero MPI address of the SPS becomes 2, so the later block for "not 2"
            ' only runs when the user entered a positive address other than 2.
            If p_nMpiSPS <= 0 Then p_nMpiSPS = 2  ' MPI-Adresse der SPS (2=Standard)

            ' Each round tries MPI at 1.5 MBit/s and 187.5 kBit/s, then DP at 1.5 MBit/s, 187.5
            ' kBit/s and 500 kBit/s, so up to five attempts.
            p_nMpiSpeed = libnodave.daveSpeed1500k
            If sps.CheckConnection() Then Return True
            p_nMpiSpeed = libnodave.daveSpeed187k
            If sps.CheckConnection() Then Return True

            p_nSPSProtokoll = libnodave.daveProtoNLproDP
            p_nMpiSpeed = libnodave.daveSpeed1500k
            If sps.CheckConnection() Then Return True
            p_nMpiSpeed = libnodave.daveSpeed187k
            If sps.CheckConnection() Then Return True
            p_nMpiSpeed = libnodave.daveSpeed500k
            If sps.CheckConnection() Then Return True

            ' Example: with MPI PC 1 and SPS 5, the first round uses PC 1 and SPS 5, this round
            ' uses PC 0 and SPS 5, and the next uses PC 0 and SPS 2, so up to fifteen attempts.
            If p_nMpiPC <> 0 Then
                p_nMpiPC = 0

                p_nSPSProtokoll = libnodave.daveProtoNLproMPI
                p_nMpiSpeed = libnodave.daveSpeed1500k
                If sps.CheckConnection() Then Return True
                p_nMpiSpeed = libnodave.daveSpeed187k
                If sps.CheckConnection() Then Return True

                p_nSPSProtokoll = libnodave.daveProtoNLproDP
                p_nMpiSpeed = libnodave.daveSpeed1500k
                If sps.CheckConnection() Then Return True
                p_nMpiSpeed = libnodave.daveSpeed187k
                If sps.CheckConnection() Then Return True
                p_nMpiSpeed = libnodave.daveSpeed500k
                If sps.CheckConnection() Then Return True
            End If

            If p_nMpiSPS <> 2 Then
                p_nMpiSPS = 2

                p_nSPSProtokoll = libnodave.daveProtoNLproMPI
                p_nMpiSpeed = libnodave.daveSpeed1500k
                If sps.CheckConnection() Then Return True
                p_nMpiSpeed = libnodave.daveSpeed187k
                If sps.CheckConnection() Then Return True

                p_nSPSProtokoll = libnodave.daveProtoNLproDP
                p_nMpiSpeed = libnodave.daveSpeed1500k
                If sps.CheckConnection() Then Return True
                p_nMpiSpeed = libnodave.daveSpeed187k
                If sps.CheckConnection() Then Return True
                p_nMpiSpeed = libnodave.daveSpeed500k
                If sps.CheckConnection() Then Return True
            End If
            ' Reached only when port 7777 was open but every NetLinkPro candidate failed. The
            ' search then continues with the ISO-over-TCP probe.
            AddText(My.Resources.NetLinkPro_Adapter_gefunden, Color.Orange)
            AddText(My.Resources.aber_keine_Verbindung_moeglich, Color.Orange)
            AddText(My.Resources.Pruefen_Sie_andere_MPI_Einstellungen, Color.Orange)
        End If

        '---------- ISO TCP ----------------
        If CheckPort(p_strSPSIpAdress, 102) Then
            IPOpen = True
            AddText(My.Resources.Direkte_Verbindung_zur_SPS_ueber_IP_Adresse_suchen, Color.Black)
            ' The MPI addresses are set to 0 and rack 0 is fixed. Only the slot is varied, in the
            ' order 2, 3, 1, 0.
            p_nSPSProtokoll = libnodave.daveProtoISOTCP
            p_nMpiSpeed = libnodave.daveSpeed1500k
            p_nMpiPC = 0
            p_nMpiSPS = 0
            p_nSPSPort = 102
            p_nSPSRack = 0 ' Rack-Adresse der SPS (Standard 0)
            p_nSPSSlot = 2

            If sps.CheckConnection() Then Return True
            p_nSPSSlot = 3
            If sps.CheckConnection() Then Return True
            p_nSPSSlot = 1
            If sps.CheckConnection() Then Return True
            p_nSPSSlot = 0
            If sps.CheckConnection() Then Return True
        End If

        ' The missing-port message appears only when neither port 7777 nor port 102 accepted a
        ' connection.
        If Not IPOpen Then
            AddText(My.Resources.Keinen_offenen_Port_gefunden, Color.Red)
        End If

        Return False
    End Function

    ''' <summary>
    ''' Searches over a serial MPI adapter with rack, slot and port at 0. CheckSpeed is called for
    ''' each tried SPS address, first 0, then 2, then each address from 3 to 31, stopping at the
    ''' first success.
    ''' </summary>
    Private Function FindCOMConnection() As Boolean
        Dim sps As New SPSClient(Me)
        AddText(My.Resources.Die_Verbindungssuche_kann_mehrere_Minuten_dauern, Color.Black)
        AddText(My.Resources.Direkte_Verbindung_zur_SPS_ueber_MPI_Adapter_suchen, Color.Black)
        p_nSPSProtokoll = libnodave.daveProtoMPI
        p_nMpiPC = 0
        p_nMpiSPS = 0
        p_nSPSPort = 0
        p_nSPSRack = 0 ' Rack-Adresse der SPS (Standard 0)
        p_nSPSSlot = 0

        If CheckSpeed(sps) Then Return True

        p_nMpiPC = 0
        If CheckSpeed(sps) Then Return True

        If p_nMpiSPS <> 2 Then
            p_nMpiSPS = 2
            If CheckSpeed(sps) Then Return True
        End If

        For i As Integer = 3 To 31
            p_nMpiSPS = i
            If CheckSpeed(sps) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Tests exactly the entered configuration once. Only here is the client's NewMessage event
    ''' wired to OnNewMessage, so its messages appear in the log.
    ''' </summary>
    Private Sub btPruefen_Click(sender As Object, e As EventArgs) Handles btPruefen.Click
        ReadValues()
        Cursor = Cursors.WaitCursor
        ListViewOutput.Items.Clear()

        AddText(My.Resources.Verbindung_wird_getestet, Color.Black)
        Dim sps As New SPSClient(Me)
        AddHandler sps.NewMessage, AddressOf OnNewMessage
        Dim ok As Boolean = sps.CheckConnection()

        ' The cursor is reset before the result line is added, so it is restored whatever
        ' CheckConnection returns.
        Cursor = Cursors.Default
        If ok Then
            AddText(My.Resources.Verbindung_erfolgreich_getestet, Color.Green)
        Else
            AddText(My.Resources.Keine_Verbindung_mit_dieser_Konfiguration, Color.Red)
        End If

    End Sub

    ''' <summary>
    ''' Tries five speeds from fastest to slowest: 1.5 MBit/s, 500, 187.5, 45.45 and 19.2 kBit/s.
    ''' 9.6 and 93.75 kBit/s are not tried here. On failure p_nMpiSpeed is left at 19.2 kBit/s.
    ''' </summary>
    Private Function CheckSpeed(ByVal sps As SPSClient) As Boolean
        p_nMpiSpeed = libnodave.daveSpeed1500k
        If sps.CheckConnection() Then Return True

        p_nMpiSpeed = libnodave.daveSpeed500k
        If sps.CheckConnection() Then Return True

        p_nMpiSpeed = libnodave.daveSpeed187k
        If sps.CheckConnection() Then Return True

        p_nMpiSpeed = libnodave.daveSpeed45k
        If sps.CheckConnection() Then Return True

        p_nMpiSpeed = libnodave.daveSpeed19k
        If sps.CheckConnection() Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Tries a blocking TCP connect, and any exception simply leaves Connected False. The socket is
    ''' closed in both cases, so the probe only tells whether the port accepted a connection.
    ''' </summary>
    Private Function CheckPort(ByVal IP As String, ByVal port As Integer) As Boolean
        Dim IsOpen As Boolean = False
        Dim tcp As New System.Net.Sockets.TcpClient
        Try
            tcp.Connect(IP, port)
        Catch ex As Exception
        End Try
        If tcp.Connected Then
            IsOpen = True
        End If
        tcp.Close()
        Return IsOpen
    End Function

    Private Sub OnNewMessage(ByVal Sender As Object, ByVal e As TextMessageEventArgs)
        ' Error messages from the client are shown in red; every other message type is shown in
        ' black.
        If e.typ = TextMessageEventArgs.Messagetyp.Error Then
            AddText(e.message, Color.Red)
        Else
            AddText(e.message, Color.Black)
        End If
    End Sub

    ''' <summary>
    ''' Appends a coloured line and keeps at most 1000 lines: adding the 1001st removes the oldest,
    ''' leaving 1000. EnsureVisible scrolls to the new line. Refresh repaints at once, which matters
    ''' because the searches run on the UI thread and would otherwise show nothing until they
    ''' finish.
    ''' </summary>
    Private Sub AddText(ByVal message As String, ByVal textfarbe As Color)
        Dim lvItem = New ListViewItem(message)
        lvItem.ForeColor = textfarbe
        ListViewOutput.Items.Add(lvItem)

        If ListViewOutput.Items.Count > 1000 Then
            ListViewOutput.Items.RemoveAt(0)
        End If
        lvItem.EnsureVisible()

        ListViewOutput.Refresh()
    End Sub

#End Region

    ''' <summary>
    ''' A combo box entry pairing a display text with an integer code. ToString returns the name, so
    ''' the ComboBox shows the text while the code setting ItemData is compared against the stored
    ''' properties.
    ''' </summary>
    Public Class EintragComboBox

        Private sName As String
        Private iID As Integer

        ''' <summary>
        ''' An entry made this way has an empty name and code 0.
        ''' </summary>
        Public Sub New()
            sName = ""
            iID = 0
        End Sub

        Public Sub New(ByVal ID As Integer, Name As String)
            sName = Name
            iID = ID
        End Sub

        Public Property Name() As String
            Get
                Return sName
            End Get
            Set(value As String)
                sName = value
            End Set
        End Property

        Public Property ItemData As Integer
            Get
                Return iID
            End Get
            Set(value As Integer)
                iID = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return sName
        End Function

    End Class
End Class
