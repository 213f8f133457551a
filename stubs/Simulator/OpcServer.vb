' Stand-in OPC UA server: answers the OPC UA SDK stand-in over TCP, one request a line
' (HELLO name | PING | READ node | WRITE node value | BROWSE node -> OK [answer] | ERR text).
' Nodes are named by string id; namespace 1 is "S7COM:".
Public Class OpcServer
    Inherits LineServer
    Public Shared ReadOnly Namespaces As String() = {"http://opcfoundation.org/UA/", "S7COM:"}

    Private ReadOnly m_nodes As New Dictionary(Of String, Object)

    Public Sub New(ByVal port As Integer)
        MyBase.New(port)
    End Sub

    Protected Overrides Function Answer(ByVal p As String(), ByRef connected As Boolean) As String
        Select Case p(0)
            Case "READ"
                Return If(p(1) = Opc.Ua.Variables.Server_NamespaceArray.ToString(), "OK " & Opc.Ua.Wire.Encode(Namespaces), ReadNode(p(1)))
            Case "WRITE"
                SetNode(p(1), Opc.Ua.Wire.Decode(p(2)))
            Case "BROWSE"
                Return "OK " & String.Join(" ", Browse(p(1)))
        End Select
        Return "OK"
    End Function

    Private Function ReadNode(ByVal node As String) As String
        SyncLock m_nodes
            If Not m_nodes.ContainsKey(node) Then Return "ERR BadNodeIdUnknown " & node
            Return "OK " & Opc.Ua.Wire.Encode(m_nodes(node))
        End SyncLock
    End Function

    ''' <summary>
    ''' The children of a node: ids one level below it ("A" has "A.B"); the objects folder has the
    ''' top level.
    ''' </summary>
    Private Function Browse(ByVal node As String) As IEnumerable(Of String)
        Dim parent As Opc.Ua.NodeId = Opc.Ua.NodeId.Parse(node)
        Dim prefix As String = If(TypeOf parent.Identifier Is String, CStr(parent.Identifier) & ".", "")
        SyncLock m_nodes
            Return m_nodes.Keys.Select(Function(k) Opc.Ua.NodeId.Parse(k)).
                Where(Function(n) CStr(n.Identifier).StartsWith(prefix)).
                Select(Function(n) New Opc.Ua.NodeId(prefix & CStr(n.Identifier).Substring(prefix.Length).Split("."c)(0), n.NamespaceIndex).ToString()).
                Distinct().ToList()
        End SyncLock
    End Function

    Public Sub SetNode(ByVal node As String, ByVal value As Object)
        SyncLock m_nodes
            m_nodes(node) = value
        End SyncLock
    End Sub

    Public Function GetNode(ByVal node As String) As Object
        SyncLock m_nodes
            Return If(m_nodes.ContainsKey(node), m_nodes(node), Nothing)
        End SyncLock
    End Function

    ''' <summary>
    ''' Sets a node of namespace "S7COM:" from text: a whole number as Int32, a decimal one as
    ''' Double, true/false as Boolean, anything else as String.
    ''' </summary>
    Public Sub SetValue(ByVal id As String, ByVal text As String)
        Dim value As Object = text
        Dim i As Integer, d As Double, b As Boolean
        If Integer.TryParse(text, i) Then
            value = i
        ElseIf Double.TryParse(text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then
            value = d
        ElseIf Boolean.TryParse(text, b) Then
            value = b
        End If
        SetNode(New Opc.Ua.NodeId(id, 1US).ToString(), value)
    End Sub
End Class
