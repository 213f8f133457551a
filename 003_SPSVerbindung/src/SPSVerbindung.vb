' Connects to a PLC through libnodave and keeps a background task polling registered CMemory
' objects. SPSClient opens a socket or S7online handle, wraps it in an adapter interface and then
' a connection, and Connect starts a Task that calls Update on each CMemory per pass, raises
' Intervall after a pass without failure and reconnects after a failure. The read and write
' methods send their libnodave requests one at a time through m_SyncLock. SPSGruppe registers one
' CMemory with the client in Init, turns item IDs into CValueSPS addresses, moves change callbacks
' onto the form's UI thread and encodes written values per format before calling WriteBytes. Init
' must precede adding items, and Disconnect closes the handles only after the polling task has
' ended.
Imports System.Threading
Imports System.Windows.Forms
Imports VerbindungAllgemein
Imports Opc
Imports Opc.Ua


Public Class SPSClient
    ''' <summary>
    ''' Supplies protocol, addresses, rack/slot, timeout, speed and the polling interval. It is read
    ''' on every open and reconnect, so changes take effect on the next connection attempt.
    ''' </summary>
    Private m_spsEinstellungen As DialogEinstellungenSPS

    ''' <summary>
    ''' rfd holds the socket or S7online handle, and wfd mirrors it. An rfd of 0 means no port is
    ''' open, and CloseConnection uses that to decide whether to release anything.
    ''' </summary>
    Private m_fds As libnodave.daveOSserialType
    ''' <summary>
    ''' Adapter built on m_fds by OpenAdapter. Nothing when closed.
    ''' </summary>
    Private m_di As libnodave.daveInterface
    ''' <summary>
    ''' Connection built on m_di by OpenConnection. It stays Nothing in simulated mode and after
    ''' CloseConnection.
    ''' </summary>
    Private m_dc As libnodave.daveConnection
    ''' <summary>
    ''' The polling task, which Disconnect chains its close step onto.
    ''' </summary>
    Private m_thread As Task = Nothing
    ''' <summary>
    ''' Guards m_dc in the read and write methods. The getU8/getS16/... calls decode the buffer
    ''' filled by the last readBytes, so a read and its decoding must stay inside one lock.
    ''' </summary>
    Private m_SyncLock As New System.Object          ' Lock-Objekt
    ''' <summary>
    ''' Set while the polling loop reconnects or after repeated failures. While it is True,
    ''' WorkingThread skips Update. AnfordAbbrechen reports it.
    ''' </summary>
    Private m_bAbbrechen As Boolean = False

    ''' <summary>
    ''' Created anew by each successful Connect and cancelled by Disconnect.
    ''' </summary>
    Dim tokenSource As CancellationTokenSource


    Public Event NewMessage(ByVal Sender As Object, ByVal e As TextMessageEventArgs)
    ''' <summary>
    ''' The CMemory objects polled each pass. The list locks on itself, not on m_SyncLock.
    ''' </summary>
    Private m_listMemory As New List(Of CMemory)


    Public Sub New(ByRef spsEinstellungen As DialogEinstellungenSPS)
        m_spsEinstellungen = spsEinstellungen
    End Sub


    ''' <summary>
    ''' Runs the same open sequence as Connect and then always closes again, so it only probes
    ''' reachability. CloseConnection also releases whatever a partial failure left open.
    ''' </summary>
    Public Function CheckConnection() As Boolean
        Dim bConnected As Boolean = False
        If PortOpen() Then
            OpenAdapter()
            If (InitAdapter() AndAlso OpenConnection()) Then
                bConnected = True
            End If
        End If
        CloseConnection()


        Return bConnected
    End Function

    ''' <summary>
    ''' In simulated mode no port is opened and m_dc stays Nothing, but the polling loop still runs.
    ''' Otherwise it opens port, adapter and connection in that order and starts the loop only if
    ''' all succeed.
    ''' </summary>
    Public Function Connect() As Boolean


        If (m_spsEinstellungen.IsSimuliert() = True) Then
            SendWarning("Verbindung wird simuliert")
            m_dc = Nothing

            tokenSource = New CancellationTokenSource
            ' tokenSource is passed both to the loop and to StartNew, so a cancel before the task
            ' starts keeps the loop from running at all.
            m_thread = Task.Factory.StartNew(Sub() WorkingThread(m_spsEinstellungen.p_nSPSIntervall, tokenSource), tokenSource)
            Return True
        End If


        If PortOpen() Then
            OpenAdapter()
            If (InitAdapter() AndAlso OpenConnection()) Then

                tokenSource = New CancellationTokenSource
                m_thread = Task.Factory.StartNew(Sub() WorkingThread(m_spsEinstellungen.p_nSPSIntervall, tokenSource), tokenSource)

                Return True
            End If
        End If
        ' A failed open still leaves a handle or adapter set, so it is released here before
        ' returning False.
        CloseConnection()
        Return False
    End Function

    ''' <summary>
    ''' Returns at once. The callback fires from a continuation after the polling task ends, whether
    ''' it completed or was cancelled, and not necessarily on the UI thread. It needs a prior
    ''' successful Connect, which sets tokenSource and m_thread.
    ''' </summary>
    Public Sub Disconnect(ByVal disconected As SPS_ClosedDelegate)

        tokenSource.Cancel()
        m_thread.ContinueWith(Sub() ReadyToClose(disconected))
    End Sub

    ''' <summary>
    ''' Runs only after WorkingThread has exited, so no polling pass is still using m_dc or m_di
    ''' while they are released.
    ''' </summary>
    Private Sub ReadyToClose(ByVal disconnected As SPS_ClosedDelegate)
        CloseConnection()
        disconnected.Invoke()
    End Sub

    ''' <summary>
    ''' Releases in reverse order of opening: connection, then adapter, then port. Resetting rfd to
    ''' 0 makes a second call a no-op for the port. The close call is chosen from the connection
    ''' type in the settings.
    ''' </summary>
    Private Sub CloseConnection()
        If (m_dc IsNot Nothing) Then
            SendMessage(My.Resources.Verbindung_zur_SPS_beenden)
            m_dc = Nothing
        End If

        If (m_di IsNot Nothing) Then
            SendMessage(My.Resources.Adapter_wieder_freigeben)
            m_di.disconnectAdapter()
            m_di = Nothing
        End If

        If (m_fds.rfd <> 0) Then
            If (m_spsEinstellungen.IsSerial() Or m_spsEinstellungen.IsIp()) Then
                SendMessage(My.Resources.Schnittstelle_wieder_freigeben)
                libnodave.closePort(m_fds.rfd)
            ElseIf (m_spsEinstellungen.IsS7Online()) Then
                SendMessage(My.Resources.Verbindung_zu_s7onlinx_dll_schliessen)
                libnodave.closeS7online(m_fds.rfd)
            End If
            m_fds.rfd = 0
        End If
    End Sub

    Public Function AnfordAbbrechen() As Boolean
        Return m_bAbbrechen
    End Function

    ''' <summary>
    ''' The counter wurdeAbgebrochen grows by one when an Update returns True, which ends the pass,
    ''' and is reset to 0 when an Update returns False. Example: with memories A and B, A returns
    ''' False (count 0) and B returns True (count 1), so Intervall is skipped. After the sleep, the
    ''' loop closes and reopens everything, and a successful reopen clears the count. If the reopen
    ''' fails, m_bAbbrechen stays True, Update is no longer called, the else branch resets the
    ''' count, and Intervall is raised every pass.
    ''' </summary>
    Private Sub WorkingThread(ByVal intervall As Integer, ByVal cts As CancellationTokenSource)
        Dim token As CancellationToken = cts.Token
        Dim wurdeAbgebrochen As Integer = 0
        m_bAbbrechen = False
        Do
            ' A copy taken under the lock, so Init or RemoveGroup may change the list meanwhile.
            Dim memories As CMemory()
            SyncLock m_listMemory
                memories = m_listMemory.ToArray()
            End SyncLock
            For Each obj As CMemory In memories
                ' While m_bAbbrechen is True, AndAlso keeps Update from being called at all.
                If m_bAbbrechen = False AndAlso obj.Update() Then
                    If m_bAbbrechen = False Then
                        wurdeAbgebrochen += 1
                        Exit For
                    End If
                Else
                    wurdeAbgebrochen = 0
                End If
                ' Cancellation is checked after each memory, so Disconnect does not wait for a
                ' full pass. Exit Sub skips the reset of m_bAbbrechen at the end.
                If token.IsCancellationRequested Then Exit Sub
            Next obj
            If wurdeAbgebrochen = 0 Then
                ' Raised from this task's thread, only after a pass in which no Update reported
                ' failure.
                RaiseEvent Intervall(Me, New EventArgs)
            End If
            ' Milliseconds. It also runs after a failed pass, which gives a delay before the
            ' reconnect below.
            System.Threading.Thread.Sleep(intervall)

            If wurdeAbgebrochen > 2 Then
                m_bAbbrechen = True
            End If
            ' m_bAbbrechen is set before closing, so AnfordAbbrechen reports True throughout the
            ' reconnect and stays True if it fails.
            If (wurdeAbgebrochen > 0 And m_bAbbrechen = False) Then
                m_bAbbrechen = True
                CloseConnection()
                If PortOpen() Then
                    OpenAdapter()
                    If (InitAdapter() AndAlso OpenConnection()) Then
                        m_bAbbrechen = False
                        wurdeAbgebrochen = 0
                        SendMessage(My.Resources.Verbindung_zur_SPS_nach_kurzzeitigem_Unterbruch_wieder_hergestellt)
                    End If
                End If
            End If

        Loop While (token.IsCancellationRequested = False)

        ' Reached only when the loop condition sees the cancellation, not through the Exit Sub
        ' above.
        m_bAbbrechen = False
    End Sub

    ''' <summary>
    ''' Uses the same lock as the snapshot in WorkingThread. A memory added during a pass is polled
    ''' from the next pass on.
    ''' </summary>
    Public Sub AddMemory(ByVal memory As CMemory)
        SyncLock m_listMemory
            m_listMemory.Add(memory)
        End SyncLock
    End Sub
    Public Sub RemoveMemory(ByVal memory As CMemory)
        SyncLock m_listMemory
            m_listMemory.Remove(memory)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Calls made directly on the returned connection are not serialised by m_SyncLock.
    ''' </summary>
    Public Function GetConnection() As libnodave.daveConnection
        Return m_dc
    End Function

    ''' <summary>
    ''' Returns libnodave's result code, where 0 means success. On a nonzero result opcValue is left
    ''' unchanged. A negative DB number is sent as 0. The format chain is ordered: the i8 branch
    ''' also catches any remaining format whose length is below 2. For example, format i16 with
    ''' length 1 is decoded with getS8. Format B reads one byte and extracts adr.GetBit from it. ST
    ''' and Bytes consume exactly GetLenght bytes.
    ''' </summary>
    Public Function ReadBytes(ByVal adr As CValueSPS, ByRef opcValue As Opc.Ua.DataValue) As Integer
        Dim val As New DataValue
        Dim nAreaDB As Integer
        SyncLock m_SyncLock  ' Kritischer Abschnitt
            nAreaDB = adr.GetDB()
            If nAreaDB < 0 Then    ' -1, etc wegmachen
                nAreaDB = 0
            End If
            ReadBytes = m_dc.readBytes(adr.GetArea().GetAreaCode(), nAreaDB, adr.GetByte, adr.GetLenght, Nothing)
            If ReadBytes = 0 Then
                If adr.GetFormat() = DataValueV.Format.B Then
                    Dim nbyte = m_dc.getU8()
                    val.SetBit(nbyte, adr.GetBit)
                    opcValue.Value = val.m_value
                ElseIf adr.GetFormat() = DataValueV.Format.i8U Then
                    opcValue.Value = m_dc.getU8()
                ElseIf adr.GetFormat() = DataValueV.Format.i8 Or adr.GetLenght() < 2 Then
                    opcValue.Value = m_dc.getS8()
                ElseIf adr.GetFormat() = DataValueV.Format.i16 Then
                    opcValue.Value = m_dc.getS16()
                ElseIf adr.GetFormat() = DataValueV.Format.i16U Then
                    opcValue.Value = m_dc.getU16()
                ElseIf adr.GetFormat() = DataValueV.Format.i32 Then
                    opcValue.Value = m_dc.getS32()
                ElseIf adr.GetFormat() = DataValueV.Format.i32U Then
                    opcValue.Value = m_dc.getU32()
                ElseIf adr.GetFormat() = DataValueV.Format.f Then
                    opcValue.Value = m_dc.getFloat()
                ElseIf adr.GetFormat() = DataValueV.Format.ST Then
                    Dim b(adr.GetLenght() - 1) As Byte
                    For i As Integer = 0 To b.Length - 1
                        b(i) = m_dc.getU8()
                    Next
                    val.SetString(b, 0)
                    opcValue.Value = val.m_value
                ElseIf adr.GetFormat() = DataValueV.Format.Bytes Then
                    Dim b(adr.GetLenght() - 1) As Byte
                    For i As Integer = 0 To b.Length - 1
                        b(i) = m_dc.getU8()
                    Next
                    val.SetBytes(b)
                    opcValue.Value = val.m_value
                Else
                    Throw New NotImplementedException
                End If
            Else
                ' Leaving through Exit Function still releases the SyncLock, and ReadBytes already
                ' holds the error code.
                Exit Function
            End If
        End SyncLock

    End Function

    ''' <summary>
    ''' The buffer is reallocated to the address length, so callers need not size it. libnodave
    ''' fills it directly rather than through the get* accessors.
    ''' </summary>
    Public Function ReadManyBytes(ByVal adr As CValueSPS, ByRef buffer As Byte()) As Integer
        Dim nAreaDB As Integer
        SyncLock m_SyncLock  ' Kritischer Abschnitt
            ReDim buffer(adr.GetLenght() - 1)
            nAreaDB = adr.GetDB()
            If nAreaDB < 0 Then    ' -1, etc wegmachen
                nAreaDB = 0
            End If
            ReadManyBytes = m_dc.readManyBytes(adr.GetArea().GetAreaCode(), nAreaDB, adr.GetByte, adr.GetLenght, buffer)
        End SyncLock

    End Function

    ''' <summary>
    ''' Same as the overload above but with raw area, DB, start and length. A len of 0 gives an
    ''' empty buffer.
    ''' </summary>
    Public Function ReadManyBytes(ByVal area As Integer, ByVal DBnumber As Integer, ByVal start As Integer, _
                                  ByVal len As Integer, ByRef buffer As Byte()) As Integer

        SyncLock m_SyncLock  ' Kritischer Abschnitt
            ReDim buffer(len - 1)
            If DBnumber < 0 Then    ' -1, etc wegmachen
                DBnumber = 0
            End If
            ReadManyBytes = m_dc.readManyBytes(area, DBnumber, start, len, buffer)
        End SyncLock
    End Function

    ''' <summary>
    ''' Writes len bytes from buffer as given, so the caller must already have encoded them. It
    ''' returns libnodave's code, where 0 means success.
    ''' </summary>
    Public Function WriteBytes(ByVal area As Integer, ByVal DBnumber As Integer, ByVal start As Integer, _
                                  ByVal len As Integer, ByVal buffer As Byte()) As Integer

        SyncLock m_SyncLock  ' Kritischer Abschnitt
            If DBnumber < 0 Then
                DBnumber = 0
            End If
            WriteBytes = m_dc.writeBytes(area, DBnumber, start, len, buffer)
        End SyncLock
    End Function

    ''' <summary>
    ''' These wrappers only pick the message type for SendMessage.
    ''' </summary>
    Public Sub SendMessage(ByVal strText As String)
        SendMessage(strText, TextMessageEventArgs.Messagetyp.Message)
    End Sub
    Public Sub SendWarning(ByVal strText As String)
        SendMessage(strText, TextMessageEventArgs.Messagetyp.Warning)
    End Sub
    Public Sub SendError(ByVal strText As String)
        SendMessage(strText, TextMessageEventArgs.Messagetyp.Error)
    End Sub
    Public Sub SendDebug(ByVal strText As String)
        SendMessage(strText, TextMessageEventArgs.Messagetyp.Debug)
    End Sub

    Public Sub SendMessage(ByVal strText As String, ByVal typ As TextMessageEventArgs.Messagetyp)
        Dim m As New TextMessageEventArgs(strText, typ)
        OnNewMessage(Me, m)
    End Sub

    ''' <summary>
    ''' The event is raised with Me as sender and runs on the calling thread, which may be the
    ''' polling task.
    ''' </summary>
    Protected Overridable Sub OnNewMessage(ByVal Sender As Object, ByVal e As TextMessageEventArgs)
        RaiseEvent NewMessage(Me, e)
    End Sub


    ''' <summary>
    ''' Maps the configured protocol to a way of opening the port. MPI and AS511 go through the
    ''' serial path with parity 'O' and 'E'. All ISO-TCP, IBH and NetLink variants open a socket.
    ''' Any other protocol value returns False, so Connect fails.
    ''' </summary>
    Private Function PortOpen() As Boolean
        PortOpen = False

        If m_spsEinstellungen.p_nSPSProtokoll = libnodave.daveProtoMPI Then
            PortOpen = PortOpenSerial("O"c)
        ElseIf m_spsEinstellungen.p_nSPSProtokoll = libnodave.daveProtoAS511 Then
            PortOpen = PortOpenSerial("E"c)
        ElseIf m_spsEinstellungen.p_nSPSProtokoll = libnodave.daveProtoS7online Then
            PortOpen = PortOpenS7Online()
        ElseIf m_spsEinstellungen.p_nSPSProtokoll = libnodave.daveProtoISOTCP Then
            PortOpen = PortOpenIP()
        ElseIf m_spsEinstellungen.p_nSPSProtokoll = libnodave.daveProtoISOTCP243 Then
            PortOpen = PortOpenIP()
        ElseIf m_spsEinstellungen.p_nSPSProtokoll = libnodave.daveProtoMPI_IBH Then
            PortOpen = PortOpenIP()
        ElseIf m_spsEinstellungen.p_nSPSProtokoll = libnodave.daveProtoPPI_IBH Then
            PortOpen = PortOpenIP()
        ElseIf m_spsEinstellungen.p_nSPSProtokoll = libnodave.daveProtoNLpro Or _
            m_spsEinstellungen.p_nSPSProtokoll = libnodave.daveProtoNLproMPI Or _
            m_spsEinstellungen.p_nSPSProtokoll = libnodave.daveProtoNLproDP Then
            PortOpen = PortOpenIP()
        End If

    End Function


    Private Function PortOpenSerial(ByVal chParity As Char) As Boolean


        'für spätere serielle Verbindungen
        Return True

    End Function

    ''' <summary>
    ''' openSocket returns a descriptor, and any value of 0 or less is treated as failure. The same
    ''' descriptor serves for reading and writing.
    ''' </summary>
    Private Function PortOpenIP() As Boolean
        Dim strText As String = _
            My.Resources.Verbindung_ueber_TCP_IP_mit_Adresse & " " & m_spsEinstellungen.p_strSPSIpAdress & ", " & _
            My.Resources.Port & " " & m_spsEinstellungen.p_nSPSPort & " ..."
        SendMessage(strText)

        m_fds.rfd = libnodave.openSocket(m_spsEinstellungen.p_nSPSPort, m_spsEinstellungen.p_strSPSIpAdress)
        m_fds.wfd = m_fds.rfd

        If m_fds.rfd <= 0 Then
            SendError(My.Resources.Verbindung_zur_SPS_konnte_nicht_hergestellt_werden)
            Return False
        End If

        Return True
    End Function

    Private Function PortOpenS7Online() As Boolean
        Dim strText As String = _
            My.Resources.Verbindung_ueber_S7_Online

        SendMessage(strText)

        ' The returned handle is stored in both fields, as with a socket, and 0 or less counts as
        ' failure.
        m_fds.rfd = libnodave.openS7online("/S7online")
        m_fds.wfd = m_fds.rfd

        If m_fds.rfd <= 0 Then
            SendError(My.Resources.Verbindung_zur_SPS_konnte_nicht_hergestellt_werden)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds the interface over the port handle with the local MPI address, protocol and speed,
    ''' and applies the timeout. It always returns True, and callers ignore the result.
    ''' </summary>
    Private Function OpenAdapter() As Boolean
        Dim strText As String = _
            My.Resources.Interface_IF1_mit_Adresse & " " & m_spsEinstellungen.p_nMpiPC & ", " & _
            My.Resources.Baudrate & " " & m_spsEinstellungen.GetMPISpeed()
        SendMessage(strText)

        m_di = New libnodave.daveInterface(m_fds, "IF1", m_spsEinstellungen.p_nMpiPC, m_spsEinstellungen.p_nSPSProtokoll, m_spsEinstellungen.p_nMpiSpeed)
        m_di.setTimeout(m_spsEinstellungen.p_nSPSTimeout)

        Return True
    End Function


    ''' <summary>
    ''' A nonzero result is a libnodave error code, and daveStrerror turns it into text for the
    ''' message.
    ''' </summary>
    Private Function InitAdapter() As Boolean
        SendMessage(My.Resources.Adapter_initialisieren)

        Dim res As Integer = m_di.initAdapter()
        If res <> 0 Then
            Dim strText As String = _
                My.Resources.Fehler_bei_Initalisierung & " (" & My.Resources.Fehlercode & ": " & res & ": " & libnodave.daveStrerror(res)

            SendError(strText)
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' After connectPLC succeeds, a one-byte read of flag byte 0 checks that the PLC actually
    ''' answers. It returns True only if both calls return 0. m_dc stays assigned on failure so
    ''' CloseConnection can clear it.
    ''' </summary>
    Private Function OpenConnection() As Boolean
        Dim strText As String = My.Resources.Verbindung_zur_SPS_mit_Adresse & " " & m_spsEinstellungen.p_nMpiSPS & ", " & _
            My.Resources.Rack & " " & m_spsEinstellungen.p_nSPSRack & ", " & _
            My.Resources.Steckplatz & " " & m_spsEinstellungen.p_nSPSSlot & " " & My.Resources.herstellen
        SendMessage(strText)

        Dim res As Integer

        m_dc = New libnodave.daveConnection(m_di, m_spsEinstellungen.p_nMpiSPS, m_spsEinstellungen.p_nSPSRack, m_spsEinstellungen.p_nSPSSlot)
        res = m_dc.connectPLC()

        If res <> 0 Then
            strText = _
                My.Resources.Verbindung_zur_SPS_konnte_nicht_hergestellt_werden & " (" & My.Resources.Fehlercode & ": " & res & ": " & libnodave.daveStrerror(res)
            SendError(strText)
            Return False
        Else
            'Test ob aktiv:
            res = m_dc.readBytes(libnodave.daveFlags, 0, 0, 1, Nothing)
            If res <> 0 Then
                strText = _
                    My.Resources.Fehler_beim_Auslesen_von_MB0 & " (" & My.Resources.Fehlercode & ": " & res & ": " & libnodave.daveStrerror(res)
                SendError(strText)
                Return False
            Else
                Return True
            End If

        End If
    End Function

    ''' <summary>
    ''' Uses Encoding.Default, so the byte values depend on the platform's default encoding. ByRef
    ''' has no effect here.
    ''' </summary>
    Function TextStringToByteArray(ByRef str As String) As Byte()
        Return System.Text.Encoding.Default.GetBytes(str)
    End Function

    ''' <summary>
    ''' Raised on the polling task's thread, so UI handlers must marshal themselves.
    ''' </summary>
    Public Event Intervall(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub SPS_ClosedDelegate()
End Class

''' <summary>
''' One group of items sharing a CMemory registered with an SPSClient. Change callbacks are moved to
''' the form's thread before touching controls.
''' </summary>
Public Class SPSGruppe
    Implements IGruppe

    Protected m_form As Form
    Protected m_SPSClient As SPSClient
    ''' <summary>
    ''' Nothing before Init and after RemoveGroup, and AddItemIntern throws while it is Nothing.
    ''' </summary>
    Protected m_Memory As CMemory = Nothing


    Public Sub New(ByVal client As SPSClient)
        m_SPSClient = client
    End Sub

    ''' <summary>
    ''' Each call creates and registers a new CMemory. Calling it twice leaves the earlier memory in
    ''' the client's list, while m_Memory keeps only the new one.
    ''' </summary>
    Public Overridable Function Init(ByVal Gruppenname As String, ByVal Formular As Form) As CMemory
        m_form = Formular
        m_Memory = New CMemory(m_SPSClient)
        m_SPSClient.AddMemory(m_Memory)
        Return m_Memory
    End Function

    ''' <summary>
    ''' Clears the items but keeps the memory registered for polling.
    ''' </summary>
    Public Sub RemoveItems()
        If Not m_Memory Is Nothing Then
            m_Memory.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Unregisters first and then clears. A pass already running may still hold the memory in its
    ''' snapshot until that pass ends.
    ''' </summary>
    Public Sub RemoveGroup()
        m_SPSClient.RemoveMemory(m_Memory)
        If Not m_Memory Is Nothing Then
            m_Memory.Clear()
            m_Memory = Nothing
        End If
    End Sub

    ''' <summary>
    ''' objReference is handed to CMemory together with OnDataChange, which updates it only if it is
    ''' a Label, TextBox, ToolStripProgressBar or Button.
    ''' </summary>
    Public Overridable Function AddItemStandard(ByVal ItemID As String, _
        ByVal format As DataValueV.Format, ByVal objReference As Object) As Object

        Return AddItemIntern(ItemID, format, objReference, AddressOf OnDataChange)
    End Function


    Protected Function AddItemIntern(ByVal ItemID As String, ByVal format As DataValueV.Format, _
                                ByVal objReference As Object,
                                Optional ByVal callback As CMemory.OnDataChangeDelegate = Nothing) As CValueSPS

        If m_Memory Is Nothing Then
            Throw New System.ApplicationException("PLC group not initialized!")
        End If

        Dim iv As New CValueSPS
        ' OrElse tries the OPC address syntax first and the SPS syntax only if that fails.
        ' GetLastError then reflects the last attempt.
        If (iv.SetValueOPC(ItemID, format) OrElse iv.SetValueSPS(ItemID, format)) Then
            m_Memory.AddAdress(iv, objReference, callback)
            AddItemIntern = iv
        Else
            m_SPSClient.SendError(My.Resources.Fehler_in_Adresse & " " & ItemID & " (" & iv.GetLastError() & ")")
            AddItemIntern = Nothing
        End If

    End Function

    ''' <summary>
    ''' Off the UI thread it re-enters itself through Form.Invoke, which blocks the caller until the
    ''' control is updated. Other control types are ignored. Conversion or range errors, such as a
    ''' progress value outside the bar's range, are reported through SendError rather than thrown.
    ''' For a Button, CInt rounds half to even, so 2.5 shows "2".
    ''' </summary>
    Private Sub OnDataChange(ByVal clientHandle As Object, ByVal value As DataValue)
        'Auf Hauptthread um zu synchronisieren
        Try
            If m_form.InvokeRequired Then
                Dim d As New CMemory.OnDataChangeDelegate(AddressOf OnDataChange)
                m_form.Invoke(d, New Object() {clientHandle, value})
            Else
                If TypeOf clientHandle Is Label Then
                    CType(clientHandle, Label).Text = value.m_value
                ElseIf TypeOf clientHandle Is TextBox Then
                    CType(clientHandle, TextBox).Text = value.m_value
                ElseIf TypeOf clientHandle Is ToolStripProgressBar Then
                    CType(clientHandle, ToolStripProgressBar).Value = value.m_value
                ElseIf TypeOf clientHandle Is Button Then
                    CType(clientHandle, Button).Text = CStr(CInt(value.m_value))
                End If

            End If
        Catch ex As Exception
            m_SPSClient.SendError("Error SPS OnDataChange on Object " & clientHandle.ToString() & ": " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts only the OPC address syntax, and an invalid address yields an empty DataValue. The
    ''' value comes from m_Memory, not from a new PLC read.
    ''' </summary>
    Public Function ReadValue(ByVal ItemID As String, ByVal format As DataValueV.Format) As Opc.Ua.DataValue Implements IGruppe.ReadValue

        Dim iv As New CValueSPS
        If iv.SetValueOPC(ItemID, format) = False Then
            m_SPSClient.SendError(My.Resources.Fehler_in_Adresse & " " & ItemID & " (" & iv.GetLastError() & ")")
            Return New Opc.Ua.DataValue()
        End If

        Dim val As New Opc.Ua.DataValue
        val.Value = m_Memory.GetValue(iv).m_value
        Return val
    End Function


    ''' <summary>
    ''' Encodes the value according to the address format and writes it with WriteBytes. Write and
    ''' encoding errors are only reported, so the result is True whenever the address parses.
    ''' Formats other than i8U, i16, i32, ST, Bytes and DateAndTime raise NotImplementedException,
    ''' which the Catch below reports.
    ''' </summary>
    Public Function WriteValue(ByVal ItemID As String, ByVal format As DataValueV.Format, ByVal value As Opc.Ua.DataValue) As Boolean Implements IGruppe.WriteValue
        Dim err As Integer = 0
        Dim iv As New CValueSPS
        If iv.SetValueOPC(ItemID, format) = False Then
            m_SPSClient.SendError(My.Resources.Fehler_in_Adresse & " " & ItemID & " (" & iv.GetLastError() & ")")
            Return False
        End If
        Try
            If iv.GetFormat() = DataValueV.Format.i8U Then
                err = m_SPSClient.WriteBytes(iv.GetArea().GetAreaCode(), iv.GetDB(), iv.GetByte(), iv.GetLenght(), DataValue.GetS7Byte(value.Value))
            ElseIf iv.GetFormat() = DataValueV.Format.i16 Then
                err = m_SPSClient.WriteBytes(iv.GetArea().GetAreaCode(), iv.GetDB(), iv.GetByte(), iv.GetLenght(), DataValue.GetS7Int16(value.Value))
            ElseIf iv.GetFormat() = DataValueV.Format.i32 Then
                err = m_SPSClient.WriteBytes(iv.GetArea().GetAreaCode(), iv.GetDB(), iv.GetByte(), iv.GetLenght(), DataValue.GetS7Int32(value.Value))
            ElseIf iv.GetFormat() = DataValueV.Format.ST Then
                ' An S7 string starts with two header bytes, so the text gets the address length
                ' minus 2. For example, a length of 12 leaves room for 10 characters.
                Dim b As Byte() = DataValue.GetS7String(value.Value, iv.GetLenght() - 2)
                err = m_SPSClient.WriteBytes(iv.GetArea().GetAreaCode(), iv.GetDB(), iv.GetByte(), iv.GetLenght(), b)
            ElseIf iv.GetFormat() = DataValueV.Format.Bytes Then
                ' value.Value must already hold a Byte array. Any other type fails the conversion
                ' and is reported by the Catch.
                Dim b As Byte() = value.Value
                err = m_SPSClient.WriteBytes(iv.GetArea().GetAreaCode(), iv.GetDB(), iv.GetByte(), iv.GetLenght(), b)
            ElseIf iv.GetFormat() = DataValueV.Format.DateAndTime Then
                Dim b As Byte() = DataValue.GetS7DateTime(value.Value)
                err = m_SPSClient.WriteBytes(iv.GetArea().GetAreaCode(), iv.GetDB(), iv.GetByte(), iv.GetLenght(), b)
            Else
                Throw New NotImplementedException
            End If

            If err <> 0 Then m_SPSClient.SendError("Error SPSGruppe WriteValue on Object " & iv.ToString() & ": " & libnodave.daveStrerror(err))
        Catch ex As Exception
            m_SPSClient.SendError("Error SPS WriteValue on Object " & iv.ToString() & ": " & ex.Message)
        End Try

        Return True
    End Function

End Class
