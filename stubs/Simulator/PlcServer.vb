' Stand-in PLC: holds bytes per area and DB and answers the libnodave stand-in over TCP
' (CONNECT rack slot | READ area db start len | WRITE area db start hexbytes -> OK [hex] | ERR code).
' It accepts a connection only for its configured rack and slot.
Public Class PlcServer
    Inherits LineServer

    Private Const SIZE As Integer = 65536

    Private ReadOnly m_memory As New Dictionary(Of String, Byte())
    Public ReadOnly Rack As Integer
    Public ReadOnly Slot As Integer

    Public Sub New(ByVal port As Integer, ByVal rack As Integer, ByVal slot As Integer)
        MyBase.New(port)
        Me.Rack = rack
        Me.Slot = slot
    End Sub

    Protected Overrides Function Answer(ByVal p As String(), ByRef connected As Boolean) As String
        If p(0) = "CONNECT" Then
            connected = (CInt(p(1)) = Rack AndAlso CInt(p(2)) = Slot)
            Return If(connected, "OK", "ERR " & libnodave.daveResRefused)
        ElseIf Not connected Then
            Return "ERR " & libnodave.daveResNotConnected
        ElseIf p(0) = "READ" Then
            Dim data As Byte() = GetBytes(CInt(p(1)), CInt(p(2)), CInt(p(3)), CInt(p(4)))
            Return If(data Is Nothing, "ERR " & libnodave.daveResOutOfRange, "OK " & BitConverter.ToString(data).Replace("-", ""))
        ElseIf p(0) = "WRITE" Then
            Dim data(p(4).Length \ 2 - 1) As Byte
            For i As Integer = 0 To data.Length - 1
                data(i) = Convert.ToByte(p(4).Substring(2 * i, 2), 16)
            Next
            Return If(SetBytes(CInt(p(1)), CInt(p(2)), CInt(p(3)), data), "OK", "ERR " & libnodave.daveResOutOfRange)
        End If
        Return "ERR " & libnodave.daveResOutOfRange
    End Function

    Private Function Memory(ByVal area As Integer, ByVal db As Integer) As Byte()
        ' Any DB number is created on first use as 64 KiB of zeros, and other areas ignore the DB
        ' number; a real S7 PLC answers access to a data block it does not have with an error.
        Dim key As String = area & ":" & If(area = libnodave.daveDB, db, 0)
        SyncLock m_memory
            If Not m_memory.ContainsKey(key) Then m_memory(key) = New Byte(SIZE - 1) {}
            Return m_memory(key)
        End SyncLock
    End Function

    Public Function GetBytes(ByVal area As Integer, ByVal db As Integer, ByVal start As Integer, ByVal len As Integer) As Byte()
        If start < 0 OrElse len < 0 OrElse start + len > SIZE Then Return Nothing
        Dim data(len - 1) As Byte
        SyncLock m_memory
            Array.Copy(Memory(area, db), start, data, 0, len)
        End SyncLock
        Return data
    End Function

    Public Function SetBytes(ByVal area As Integer, ByVal db As Integer, ByVal start As Integer, ByVal data As Byte()) As Boolean
        If start < 0 OrElse start + data.Length > SIZE Then Return False
        SyncLock m_memory
            Array.Copy(data, 0, Memory(area, db), start, data.Length)
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' Sets the value of an address in Siemens or OPC syntax (MB0, DB1.DBW2, M0.1, DB1,D4…),
    ''' most significant byte first; a value with a decimal point in a double word is a float.
    ''' </summary>
    Public Function SetValue(ByVal address As String, ByVal value As String) As Boolean
        Dim adr As New SPSVerbindung.CValueSPS
        If Not (adr.SetValueOPC(address, VerbindungAllgemein.DataValueV.Format.Int) OrElse
                adr.SetValueSPS(address, VerbindungAllgemein.DataValueV.Format.Int)) Then Return False
        Dim area As Integer = adr.GetArea().GetAreaCode()
        Dim data As Byte()
        If adr.GetBit() <> -1 Then
            data = GetBytes(area, adr.GetDB(), adr.GetByte(), 1)
            Dim mask As Byte = CByte(1 << adr.GetBit())
            data(0) = If(CInt(value) <> 0, data(0) Or mask, data(0) And Not mask)
        ElseIf adr.GetLenght() = 4 AndAlso value.Contains(".") Then
            data = BitConverter.GetBytes(Single.Parse(value, Globalization.CultureInfo.InvariantCulture))
            Array.Reverse(data)
        Else
            Dim n As Long = CLng(value)
            data = New Byte(adr.GetLenght() - 1) {}
            For i As Integer = data.Length - 1 To 0 Step -1
                data(i) = CByte(n And &HFF)
                n >>= 8
            Next
        End If
        Return SetBytes(area, adr.GetDB(), adr.GetByte(), data)
    End Function

    Public Function GetValue(ByVal address As String) As String
        Dim adr As New SPSVerbindung.CValueSPS
        If Not (adr.SetValueOPC(address, VerbindungAllgemein.DataValueV.Format.Int) OrElse
                adr.SetValueSPS(address, VerbindungAllgemein.DataValueV.Format.Int)) Then Return Nothing
        Return BitConverter.ToString(GetBytes(adr.GetArea().GetAreaCode(), adr.GetDB(), adr.GetByte(), adr.GetLenght()))
    End Function
End Class
