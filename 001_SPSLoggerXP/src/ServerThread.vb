' Serves one connected TCP client on a background task. The task reads UTF-8 text chunks and
' answers any chunk containing GET_ITEMS with the form's GetServerMessage(False) text. Any other
' chunk is echoed back behind NOT_DEFINED. The loop ends on QUIT, on a zero-byte read, after more
' than ten consecutive unrecognised chunks, on cancellation or on a socket error, and the
' connection is then closed. Every status line is reported through the NewMessage event, which is
' raised on the worker task's thread, so handlers that touch controls must marshal to the GUI
' thread themselves.
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Net.Sockets
Imports System.Text
Imports SPSVerbindung
Imports SPSVerbindung.CMemory

Public Class ServerThread

    ''' <summary>
    ''' Markers are matched as substrings anywhere in a received chunk, not as whole messages.
    ''' </summary>
    Public Const QUIT As String = "<QUIT>"
    Public Const GET_ITEMS As String = "<GET_ITEMS>"
    Public Const NOT_DEFINED As String = "<NOT_DEFINED>"
    Public Const [ERROR] As String = "<ERROR>"

    ' is linked to the GUI thread
    Private m_form As FormLogger
    Private m_TcpClient As TcpClient
    Private m_nClientNo As Integer
    ''' <summary>
    ''' Counts consecutive unrecognised chunks; every GET_ITEMS reply resets it to zero.
    ''' </summary>
    Private m_nErrorCount As Integer

    ' define events
    Public Delegate Sub NewMessageEventHandler(ByVal Sender As Object, ByVal e As TextMessageEventArgs)
    Public Event NewMessage As NewMessageEventHandler

    ''' <summary>
    ''' The fields are assigned before the task is started so that WorkingClient sees them, and the
    ''' method returns without waiting for the client loop.
    ''' </summary>
    Public Sub Start(_form As FormLogger, _TcpClient As TcpClient, _nClientNo As Integer, ByVal cts As CancellationTokenSource)

        m_form = _form
        m_TcpClient = _TcpClient
        m_nClientNo = _nClientNo

        Task.Factory.StartNew(Sub() WorkingClient(cts), cts)
    End Sub

    Private Sub WorkingClient(ByVal cts As CancellationTokenSource)

        Dim ct As CancellationToken = cts.Token

        ' A VB upper bound of 1024 gives a 1025-byte buffer; each Read handles whatever arrived,
        ' so a marker split across two reads is not recognised.
        Dim Bytes(1024) As Byte
        Dim nbytesRead As Integer
        Dim strMessage As String
        Dim strReply As String
        Dim WriteBuffer() As Byte
        Dim strDebug As String

        ' Check, if thread is canceled

        Dim myNetworkStream As NetworkStream = m_TcpClient.GetStream()

        Dim bDone As Boolean = False

        Try
            Do While Not bDone
                ' Blocks until data arrives; a return of 0 means the peer closed the connection.
                nbytesRead = myNetworkStream.Read(Bytes, 0, Bytes.Length)
                strMessage = Encoding.UTF8.GetString(Bytes, 0, nbytesRead)
                strDebug = "Client No " & m_nClientNo & ": Receive text: " & strMessage
                SendDebug(strDebug)
                ' QUIT wins over GET_ITEMS when both occur in the same chunk, and no reply is
                ' sent.
                If (strMessage.IndexOf(QUIT) > -1 Or nbytesRead = 0) Then
                    bDone = True
                    Exit Do
                End If
                If (strMessage.IndexOf(GET_ITEMS) > -1) Then
                    strReply = m_form.GetServerMessage(False)
                    WriteBuffer = Encoding.UTF8.GetBytes(strReply)
                    myNetworkStream.Write(WriteBuffer, 0, WriteBuffer.Length)
                    SendDebug("Client No " & m_nClientNo & ": Data sendet.")
                    m_nErrorCount = 0
                Else
                    m_nErrorCount += 1
                    ' Example: ten wrong chunks in a row each get a NOT_DEFINED echo, and the
                    ' eleventh raises the count to 11, which closes the connection without
                    ' replying.
                    If (m_nErrorCount > 10) Then
                        SendError("Client No " & m_nClientNo & ": To many wrong data received.")
                        bDone = True
                    Else
                        strReply = NOT_DEFINED & ":  " & strMessage
                        WriteBuffer = Encoding.UTF8.GetBytes(strReply)
                        myNetworkStream.Write(WriteBuffer, 0, WriteBuffer.Length)
                        SendError("Client No " & m_nClientNo & ": Error message sent.")
                    End If
                End If

                ' Cancellation is only seen after a read has returned and been handled, so a
                ' client that sends nothing keeps the task waiting in Read.
                If ct.IsCancellationRequested Then
                    Exit Do
                End If

            Loop
        Catch ex As Exception
            ' Any read or write failure ends the loop and is reported as two error lines: a short
            ' one and the full exception text.
            SendError(My.Resources.Resources.Client_Nr + " " & m_nClientNo & ": " & My.Resources.Resources.Verbindungsfehler & "!")
            SendError(ex.ToString)
        End Try

        ' Closing is guarded on its own so that a close failure is reported and the closing
        ' message below is still sent.
        Try
            myNetworkStream.Close()
            m_TcpClient.Close()
        Catch ex As Exception
            SendError(My.Resources.Resources.Client_Nr + " " & m_nClientNo & ": " & My.Resources.Resources.Fehler_beim_Schliessen_der_Verbindung & ".")
            SendError(ex.ToString)
        End Try

        SendMessage(My.Resources.Resources.Client_Nr + " " & m_nClientNo & ": " & My.Resources.Resources.Verbindung_beendet & ".")

    End Sub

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

    ''' <summary>
    ''' All four typed helpers route here, wrapping the text and its type in TextMessageEventArgs.
    ''' </summary>
    Public Sub SendMessage(ByVal strText As String, ByVal typ As TextMessageEventArgs.Messagetyp)

        Dim e As New TextMessageEventArgs(strText, typ)
        OnNewMessage(Me, e)
    End Sub

    ''' <summary>
    ''' The event is always raised with Me as sender, whatever Sender is passed.
    ''' </summary>
    Protected Overridable Sub OnNewMessage(ByVal Sender As Object, ByVal e As TextMessageEventArgs)
        RaiseEvent NewMessage(Me, e)
    End Sub

End Class
