' Stand-in for the OPC UA .NET SDK (Opc.Ua): only the members that the project calls.
' Values travel to and from the stand-in server (stubs/Simulator) as one text line each, see Wire.
Imports System.Security.Cryptography.X509Certificates

Namespace Opc.Ua

    Public Class DataValue
        Public Property Value As Object

        Public Sub New()
        End Sub

        Public Sub New(ByVal value As Object)
            Me.Value = value
        End Sub
    End Class

    Public Class NodeId
        Public ReadOnly Property NamespaceIndex As UShort
        Public ReadOnly Property Identifier As Object

        Public Sub New(ByVal identifier As String, ByVal namespaceIndex As UShort)
            Me.Identifier = identifier
            Me.NamespaceIndex = namespaceIndex
        End Sub

        Public Sub New(ByVal identifier As UInteger, Optional ByVal namespaceIndex As UShort = 0)
            Me.Identifier = identifier
            Me.NamespaceIndex = namespaceIndex
        End Sub

        Public Overrides Function ToString() As String
            ' Namespace 0 keeps its "ns=0;" prefix here, so Variables.Server_NamespaceArray gives
            ' "ns=0;i=2255"; the SDK leaves that prefix out for namespace 0.
            Return "ns=" & NamespaceIndex & If(TypeOf Identifier Is String, ";s=", ";i=") & Identifier.ToString()
        End Function

        Public Shared Function Parse(ByVal text As String) As NodeId
            Dim p As String() = text.Split(New Char() {";"c}, 2)
            ' Text without an "ns=" part and a semicolon, such as "i=2255", fails in this stub,
            ' while the SDK's parser accepts it as namespace 0.
            Dim ns As UShort = CUShort(p(0).Substring(3))
            If p(1).StartsWith("i=") Then Return New NodeId(CUInt(p(1).Substring(2)), ns)
            Return New NodeId(p(1).Substring(2), ns)
        End Function
    End Class

    ''' <summary>
    ''' How the stand-in SDK and the stand-in server write values and node ids on their line protocol.
    ''' </summary>
    Public NotInheritable Class Wire
        Public Shared Function Encode(ByVal value As Object) As String
            If value Is Nothing Then Return "Null:"
            Dim text As String
            If TypeOf value Is String() Then
                text = String.Join("|", CType(value, String()).Select(Function(s) Uri.EscapeDataString(s)))
            ElseIf TypeOf value Is DateTime Then
                text = CDate(value).ToString("o")
            Else
                text = Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
            End If
            Return value.GetType().Name & ":" & Uri.EscapeDataString(text)
        End Function

        Public Shared Function Decode(ByVal wire As String) As Object
            Dim i As Integer = wire.IndexOf(":"c)
            Dim typ As String = wire.Substring(0, i)
            Dim text As String = Uri.UnescapeDataString(wire.Substring(i + 1))
            Select Case typ
                Case "Null" : Return Nothing
                Case "String[]" : Return text.Split("|"c).Select(Function(s) Uri.UnescapeDataString(s)).ToArray()
                Case "DateTime" : Return DateTime.Parse(text, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.RoundtripKind)
            End Select
            Return Convert.ChangeType(text, Type.GetType("System." & typ), Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    Public Class NodeIdCollection
        Inherits List(Of NodeId)
    End Class

    Public Class DataValueCollection
        Inherits List(Of DataValue)
    End Class

    Public Class StringCollection
        Inherits List(Of String)
    End Class

    Public Class DiagnosticInfoCollection
        Inherits List(Of Object)
    End Class

    Public Class StatusCode
        Public Property Code As UInteger

        Public Sub New(ByVal code As UInteger)
            Me.Code = code
        End Sub
    End Class

    Public Class StatusCodeCollection
        Inherits List(Of StatusCode)
    End Class

    Public Class ResponseHeader
    End Class

    Public Class ReadValueId
        Public Property NodeId As NodeId
        Public Property AttributeId As UInteger
    End Class

    Public Class ReadValueIdCollection
        Inherits List(Of ReadValueId)
    End Class

    Public Class WriteValue
        Public Property NodeId As NodeId
        Public Property AttributeId As UInteger
        Public Property Handle As Object
        Public Property Value As DataValue
    End Class

    Public Class WriteValueCollection
        Inherits List(Of WriteValue)
    End Class

    Public Class ReferenceDescription
        Public Property NodeId As NodeId
        Public Property DisplayName As String

        Public Overrides Function ToString() As String
            Return DisplayName
        End Function
    End Class

    Public Class ReferenceDescriptionCollection
        Inherits List(Of ReferenceDescription)
    End Class

    Public NotInheritable Class Attributes
        Public Const Value As UInteger = 13
    End Class

    Public NotInheritable Class Variables
        Public Shared ReadOnly Server_NamespaceArray As New NodeId(2255UI)
    End Class

    Public NotInheritable Class ReferenceTypes
        Public Shared ReadOnly HierarchicalReferences As New NodeId(33UI)
    End Class

    Public Enum TimestampsToReturn
        Source
        Server
        Both
        Neither
    End Enum

    Public Enum DiagnosticsMasks
        None = 0
        All = 1023
    End Enum

    Public Class MonitoredItemNotification
        Public Property ClientHandle As UInteger
        Public Property Value As DataValue
    End Class

    Public Class NotificationMessage
        Public Property NotificationData As New List(Of MonitoredItemNotification)

        Public Function GetDataChanges(ByVal reverse As Boolean) As List(Of MonitoredItemNotification)
            ' The reverse argument is ignored and the list comes back in stored order; the SDK
            ' reverses the order when it is true.
            Return NotificationData
        End Function
    End Class

    Public Class ServiceMessageContext
    End Class

    Public Class UserIdentity
    End Class

    Public Class EndpointDescription
        Public Property EndpointUrl As String

        Public Overrides Function ToString() As String
            Return EndpointUrl
        End Function
    End Class

    Public Class EndpointConfiguration
        Public Property OperationTimeout As Integer
        Public Property UseBinaryEncoding As Boolean

        Public Shared Function Create(ByVal configuration As ApplicationConfiguration) As EndpointConfiguration
            ' The configuration is ignored and these fixed values always come back; the SDK takes
            ' them from the configuration's transport quotas when it has them.
            Return New EndpointConfiguration With {.OperationTimeout = 120000, .UseBinaryEncoding = True}
        End Function
    End Class

    Public Class ConfiguredEndpoint
        Public Property Configuration As EndpointConfiguration
        Public Property UpdateBeforeConnect As Boolean = False

        Public Sub New(ByVal collection As Object, ByVal description As EndpointDescription, ByVal configuration As EndpointConfiguration)
            Me.Configuration = configuration
        End Sub

        ''' <summary>
        ''' Empty in this stub; the SDK asks the server for its endpoints and updates the
        ''' description from them.
        ''' </summary>
        Public Sub UpdateFromServer(ByVal bindingFactory As BindingFactory)
        End Sub
    End Class

    Public Class BindingFactory
        Public Shared Function Create(ByVal configuration As ApplicationConfiguration, ByVal context As ServiceMessageContext) As BindingFactory
            Return New BindingFactory
        End Function
    End Class

    Public Class CertificateIdentifier
        ''' <summary>
        ''' The stand-in talks without security: there is no certificate.
        ''' </summary>
        Public Function Find() As X509Certificate2
            Return Nothing
        End Function
    End Class

    Public Class SecurityConfiguration
        Public Property ApplicationCertificate As New CertificateIdentifier
    End Class

    Public Class CertificateValidationEventArgs
        Inherits EventArgs
        Public Property Accept As Boolean
    End Class

    Public Delegate Sub CertificateValidationEventHandler(ByVal validator As CertificateValidator, ByVal e As CertificateValidationEventArgs)

    Public Class CertificateValidator
        Public Event CertificateValidation As CertificateValidationEventHandler
    End Class

    Public Class ApplicationConfiguration
        Public Property ApplicationName As String
        Public Property SecurityConfiguration As New SecurityConfiguration
        Public Property CertificateValidator As New CertificateValidator
    End Class

    ''' <summary>
    ''' The connection to the server: one TCP line protocol, one request at a time.
    ''' </summary>
    Public Class SessionChannel
        Private ReadOnly m_tcp As Net.Sockets.TcpClient
        Private ReadOnly m_reader As IO.StreamReader
        Private ReadOnly m_writer As IO.StreamWriter

        Private Sub New(ByVal url As Uri, ByVal timeout As Integer)
            m_tcp = New Net.Sockets.TcpClient()
            m_tcp.Connect(url.Host, url.Port)
            m_tcp.ReceiveTimeout = timeout
            m_reader = New IO.StreamReader(m_tcp.GetStream())
            m_writer = New IO.StreamWriter(m_tcp.GetStream())
            m_writer.AutoFlush = True
        End Sub

        Public Shared Function Create(ByVal configuration As ApplicationConfiguration, ByVal description As EndpointDescription,
                                      ByVal endpointConfiguration As EndpointConfiguration, ByVal bindingFactory As BindingFactory,
                                      ByVal clientCertificate As X509Certificate2, ByVal certificateChain As Object) As SessionChannel
            ' Only the host and port of the endpoint URL are used, over plain TCP, and the binding
            ' factory and certificates are ignored; the SDK opens a secure channel with them.
            Return New SessionChannel(New Uri(description.EndpointUrl), endpointConfiguration.OperationTimeout)
        End Function

        ''' <summary>
        ''' Sends one request and returns the text after "OK"; an "ERR" answer throws.
        ''' </summary>
        Public Function Request(ByVal line As String) As String
            Dim answer As String
            SyncLock Me
                m_writer.WriteLine(line)
                answer = m_reader.ReadLine()
            End SyncLock
            If answer Is Nothing Then Throw New IO.IOException("connection closed by the server")
            If Not answer.StartsWith("OK") Then Throw New Exception(answer.Substring(4))
            Return answer.Substring(2).Trim()
        End Function

        Public Sub Close()
            m_tcp.Close()
        End Sub
    End Class

End Namespace
