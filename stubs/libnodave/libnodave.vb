' Stand-in for libnodave, the S7 PLC protocol library: only the members that SPSVerbindung calls.
' It talks a small line protocol over TCP with the stand-in PLC (stubs/Simulator):
'   CONNECT rack slot | READ area db start len | WRITE area db start hexbytes  ->  OK [hexbytes] | ERR code
Imports System.Net.Sockets
Imports System.IO

Public Class libnodave

    ' Protocol, speed and area numbers as libnodave has them (saved files keep the protocol).
    Public Const daveProtoMPI As Integer = 0
    Public Const daveProtoPPI As Integer = 10
    Public Const daveProtoAS511 As Integer = 20
    Public Const daveProtoS7online As Integer = 50
    Public Const daveProtoISOTCP As Integer = 122
    Public Const daveProtoISOTCP243 As Integer = 123
    Public Const daveProtoMPI_IBH As Integer = 223
    Public Const daveProtoPPI_IBH As Integer = 224
    Public Const daveProtoNLpro As Integer = 230
    Public Const daveProtoNLproMPI As Integer = 231
    Public Const daveProtoNLproDP As Integer = 232

    Public Const daveSpeed9k As Integer = 0
    Public Const daveSpeed19k As Integer = 1
    Public Const daveSpeed187k As Integer = 2
    Public Const daveSpeed500k As Integer = 3
    Public Const daveSpeed1500k As Integer = 4
    Public Const daveSpeed45k As Integer = 5
    Public Const daveSpeed93k As Integer = 6

    Public Const daveInputs As Integer = &H81
    Public Const daveOutputs As Integer = &H82
    Public Const daveFlags As Integer = &H83
    Public Const daveDB As Integer = &H84

    ' Result codes of this stand-in.
    Public Const daveResOK As Integer = 0
    Public Const daveResNoPeer As Integer = -1
    Public Const daveResRefused As Integer = -2
    Public Const daveResOutOfRange As Integer = 5
    Public Const daveResNotConnected As Integer = -3
    Public Const daveResTimeout As Integer = -1025

    Public Structure daveOSserialType
        Public rfd As Integer
        Public wfd As Integer
    End Structure

    Private Shared ReadOnly s_sockets As New Dictionary(Of Integer, TcpClient)
    Private Shared s_lastHandle As Integer = 0

    ''' <summary>
    ''' Opens a TCP connection; returns its handle, or 0 when nothing answers.
    ''' </summary>
    Public Shared Function openSocket(ByVal port As Integer, ByVal peer As String) As Integer
        Try
            Dim tcp As New TcpClient()
            tcp.Connect(peer, port)
            SyncLock s_sockets
                s_lastHandle += 1
                s_sockets(s_lastHandle) = tcp
                Return s_lastHandle
            End SyncLock
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Shared Function closePort(ByVal handle As Integer) As Integer
        SyncLock s_sockets
            If s_sockets.ContainsKey(handle) Then
                s_sockets(handle).Close()
                s_sockets.Remove(handle)
            End If
        End SyncLock
        Return 0
    End Function

    ''' <summary>
    ''' There is no S7online driver here: the open always fails.
    ''' </summary>
    Public Shared Function openS7online(ByVal accessPoint As String) As Integer
        Return -1
    End Function

    Public Shared Function closeS7online(ByVal handle As Integer) As Integer
        Return 0
    End Function

    Public Shared Function daveStrerror(ByVal code As Integer) As String
        Select Case code
            Case daveResOK : Return "ok"
            Case daveResNoPeer : Return "the connection to the PLC was lost"
            Case daveResRefused : Return "the PLC refused the connection (rack/slot)"
            Case daveResNotConnected : Return "not connected to the PLC"
            Case daveResOutOfRange : Return "the desired address is beyond limit for this PLC"
            Case daveResTimeout : Return "timeout: no answer from the PLC"
        End Select
        Return "error code " & code
    End Function

    Friend Shared Function GetSocket(ByVal handle As Integer) As TcpClient
        SyncLock s_sockets
            If s_sockets.ContainsKey(handle) Then Return s_sockets(handle)
        End SyncLock
        Return Nothing
    End Function

    Public Class daveInterface
        Friend m_handle As Integer
        Friend m_timeoutMs As Integer = 5000

        ''' <summary>
        ''' Only fds.rfd is kept, as the socket handle; name, local MPI address, protocol and speed
        ''' are ignored, whereas libnodave picks its transport by the protocol given here.
        ''' </summary>
        Public Sub New(ByVal fds As daveOSserialType, ByVal name As String, ByVal localMPI As Integer, ByVal protocol As Integer, ByVal speed As Integer)
            m_handle = fds.rfd
        End Sub

        ''' <summary>
        ''' The timeout in microseconds, as libnodave takes it.
        ''' </summary>
        Public Sub setTimeout(ByVal tmo As Integer)
            m_timeoutMs = tmo \ 1000
        End Sub

        Public Function initAdapter() As Integer
            If GetSocket(m_handle) Is Nothing Then Return daveResNoPeer
            Return daveResOK
        End Function

        Public Function disconnectAdapter() As Integer
            Return daveResOK
        End Function
    End Class

    Public Class daveConnection
        Private m_di As daveInterface
        Private m_rack As Integer
        Private m_slot As Integer
        Private m_reader As StreamReader
        Private m_writer As StreamWriter
        Private m_answer As Byte() = New Byte() {}
        Private m_pos As Integer

        ''' <summary>
        ''' The mpi address is not stored, unlike libnodave, which uses it to reach the PLC on MPI
        ''' and PPI links.
        ''' </summary>
        Public Sub New(ByVal di As daveInterface, ByVal mpi As Integer, ByVal rack As Integer, ByVal slot As Integer)
            m_di = di
            m_rack = rack
            m_slot = slot
        End Sub

        Public Function connectPLC() As Integer
            Dim tcp As TcpClient = GetSocket(m_di.m_handle)
            If tcp Is Nothing Then Return daveResNoPeer
            tcp.ReceiveTimeout = m_di.m_timeoutMs
            m_reader = New StreamReader(tcp.GetStream())
            m_writer = New StreamWriter(tcp.GetStream())
            m_writer.AutoFlush = True
            Return Request("CONNECT " & m_rack & " " & m_slot)
        End Function

        ''' <summary>
        ''' Reads len bytes; they are copied into buffer when one is given and stay as the answer
        ''' that getU8, getS16… read one after another.
        ''' </summary>
        Public Function readBytes(ByVal area As Integer, ByVal DBnumber As Integer, ByVal start As Integer, ByVal len As Integer, ByVal buffer As Byte()) As Integer
            Dim res As Integer = Request("READ " & area & " " & DBnumber & " " & start & " " & len)
            If res = daveResOK AndAlso buffer IsNot Nothing Then
                Array.Copy(m_answer, buffer, Math.Min(buffer.Length, m_answer.Length))
            End If
            Return res
        End Function

        ''' <summary>
        ''' Sends the whole range as one request, whereas libnodave's readManyBytes splits a range
        ''' larger than the PDU into several reads.
        ''' </summary>
        Public Function readManyBytes(ByVal area As Integer, ByVal DBnumber As Integer, ByVal start As Integer, ByVal len As Integer, ByVal buffer As Byte()) As Integer
            Return readBytes(area, DBnumber, start, len, buffer)
        End Function

        Public Function writeBytes(ByVal area As Integer, ByVal DBnumber As Integer, ByVal start As Integer, ByVal len As Integer, ByVal buffer As Byte()) As Integer
            Dim data(len - 1) As Byte
            Array.Copy(buffer, data, Math.Min(len, buffer.Length))
            Return Request("WRITE " & area & " " & DBnumber & " " & start & " " & BitConverter.ToString(data).Replace("-", ""))
        End Function

        Private Function Request(ByVal line As String) As Integer
            If m_writer Is Nothing Then Return daveResNotConnected
            Dim answer As String
            Try
                m_writer.WriteLine(line)
                answer = m_reader.ReadLine()
            Catch ex As IOException
                Return daveResTimeout
            End Try
            If answer Is Nothing Then Return daveResNoPeer
            Dim parts As String() = answer.Split(" "c)
            If parts(0) <> "OK" Then Return CInt(parts(1))
            m_pos = 0
            m_answer = New Byte() {}
            If parts.Length > 1 Then
                ReDim m_answer(parts(1).Length \ 2 - 1)
                For i As Integer = 0 To m_answer.Length - 1
                    m_answer(i) = Convert.ToByte(parts(1).Substring(2 * i, 2), 16)
                Next
            End If
            Return daveResOK
        End Function

        Private Function NextBytes(ByVal count As Integer) As Byte()
            Dim b(count - 1) As Byte
            For i As Integer = 0 To count - 1
                If m_pos < m_answer.Length Then b(i) = m_answer(m_pos)
                m_pos += 1
            Next
            Array.Reverse(b)
            Return b
        End Function

        Public Function getU8() As Integer
            Return NextBytes(1)(0)
        End Function

        Public Function getS8() As Integer
            Dim b As Integer = NextBytes(1)(0)
            Return If(b > 127, b - 256, b)
        End Function

        Public Function getU16() As Integer
            Return BitConverter.ToUInt16(NextBytes(2), 0)
        End Function

        Public Function getS16() As Integer
            Return BitConverter.ToInt16(NextBytes(2), 0)
        End Function

        Public Function getU32() As UInteger
            Return BitConverter.ToUInt32(NextBytes(4), 0)
        End Function

        Public Function getS32() As Integer
            Return BitConverter.ToInt32(NextBytes(4), 0)
        End Function

        Public Function getFloat() As Single
            Return BitConverter.ToSingle(NextBytes(4), 0)
        End Function
    End Class

End Class
