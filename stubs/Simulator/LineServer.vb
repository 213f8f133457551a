' Part of the stand-ins (PLC and OPC UA server): a TCP server on loopback that answers one text
' line with one text line, each connection on a thread of its own.
Public MustInherit Class LineServer
    Private m_listener As TcpListener
    Private ReadOnly m_clients As New List(Of TcpClient)
    Private m_port As Integer

    Protected Sub New(ByVal port As Integer)
        m_port = port
    End Sub

    ''' <summary>
    ''' The port listened on (the one chosen by the system when 0 was given).
    ''' </summary>
    Public ReadOnly Property Port As Integer
        Get
            Return m_port
        End Get
    End Property

    Public Sub Start()
        m_listener = New TcpListener(IPAddress.Loopback, m_port)
        m_listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        m_listener.Start()
        m_port = CType(m_listener.LocalEndpoint, IPEndPoint).Port
        Dim t As New Thread(AddressOf AcceptLoop)
        t.IsBackground = True
        t.Start(m_listener)
    End Sub

    ''' <summary>
    ''' Stops listening and drops every connection, as a device that is switched off.
    ''' </summary>
    Public Sub [Stop]()
        m_listener.Stop()
        SyncLock m_clients
            For Each c As TcpClient In m_clients
                c.Close()
            Next
            m_clients.Clear()
        End SyncLock
    End Sub

    ''' <summary>
    ''' The answer to one request, its words split at blanks; connected is kept per connection.
    ''' </summary>
    Protected MustOverride Function Answer(ByVal request As String(), ByRef connected As Boolean) As String

    Private Sub AcceptLoop(ByVal listener As Object)
        Try
            Do
                Dim client As TcpClient = CType(listener, TcpListener).AcceptTcpClient()
                SyncLock m_clients
                    m_clients.Add(client)
                End SyncLock
                Dim t As New Thread(AddressOf Serve)
                t.IsBackground = True
                t.Start(client)
            Loop
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        Catch ex As InvalidOperationException
        End Try
    End Sub

    Private Sub Serve(ByVal state As Object)
        Dim client As TcpClient = CType(state, TcpClient)
        Dim connected As Boolean = False
        Try
            Dim reader As New StreamReader(client.GetStream())
            Dim writer As New StreamWriter(client.GetStream())
            writer.AutoFlush = True
            Do
                Dim line As String = reader.ReadLine()
                If line Is Nothing Then Exit Do
                writer.WriteLine(Answer(line.Split(" "c), connected))
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        End Try
        client.Close()
    End Sub
End Class
