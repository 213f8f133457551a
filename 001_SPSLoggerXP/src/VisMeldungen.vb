' Turns PLC message bits into ValueMessageChange events and shows the resulting message list in a
' grid. Messages are registered by Id and bit address. For OPC UA they are grouped into bytes, and
' each polled byte is split back into per-bit events. For the SPS path they are registered bit by
' bit, and OnSetMessage and OnResetMessage raise the events. Init must run before AddMessage or
' UpdateData can report errors, and AddMessage must precede AddOPCItem or AddSPSItem.
Imports System.Threading
Imports System.Windows.Forms
Imports SPSVerbindung.CValueSPS
Imports Opc.Ua

Public Class VisMeldungen
    ''' <summary>
    ''' Registered messages keyed by Id. A duplicate Id makes Dictionary.Add throw.
    ''' </summary>
    Private m_messages As New Dictionary(Of Integer, Message)
    ''' <summary>
    ''' Byte address mapped to an 8-slot array indexed by bit number. A slot stays Nothing when no
    ''' message uses that bit.
    ''' </summary>
    Private m_bytes As New Dictionary(Of String, Message())
    ''' <summary>
    ''' Last byte value seen per byte address. It starts at -1 so the first real read always counts
    ''' as a change.
    ''' </summary>
    Private m_oldBytes As New Dictionary(Of String, Integer)
    Private m_Ausgabedialog As FormLogger = Nothing

    Event ValueMessageChange(ByVal Sender As Object, ByVal e As ValueMessageChangeEvent)

    Property BackColorMeldung As Color = Color.White
    Property ForeColorMeldung As Color = Color.Black
    Property FontMeldung As New Font("Microsoft Sans Serif", 8)
    Property BackColorWarnung As Color = Color.Orange
    Property ForeColorWarnung As Color = Color.Black
    Property FontWarnung As New Font("Microsoft Sans Serif", 8)
    Property BackColorStoerung As Color = Color.Red
    Property ForeColorStoerung As Color = Color.Black
    Property FontStoerung As New Font("Microsoft Sans Serif", 8)

    Public Sub Init(ByVal ausgabedialog As FormLogger)
        m_Ausgabedialog = ausgabedialog
    End Sub

    Public Sub AddMessage(ByVal Id As Integer, ByVal Adr As String, ByVal Msg As String)
        ' Only addresses longer than three characters are accepted. Shorter or null ones are
        ' reported through the output dialog instead.
        If (Adr IsNot Nothing) AndAlso (Adr.Count > 3) Then
            m_messages.Add(Id, New Message(Id, Adr, Msg))
        Else
            m_Ausgabedialog.AddError("Fehler in AddMessage. Ungültige Meldung: ID=" & Id.ToString & " Text=" & Msg)
        End If
    End Sub

    Public Sub AddOPCItem(ByVal gruppe As OPCUAGruppeVisMeldungen)
        gruppe.SetVisMeldungen(Me)
        ' The byte grouping has to be built before items are added, because the loop below
        ' enumerates it.
        MakeByte()
        For Each item As KeyValuePair(Of String, Message()) In m_bytes
            ' One OPC item per byte rather than per bit. The byte address serves as both item name
            ' and address.
            gruppe.AddItem(item.Key, item.Key)
        Next
    End Sub

    Private Sub MakeByte()
        Dim spsValue As New SPSVerbindung.CValueSPS
        m_bytes.Clear()
        m_oldBytes.Clear()

        'Gruppierung der Meldungsbits in Bytes
        For Each meldung As KeyValuePair(Of Integer, Message) In m_messages
            ' Addresses that cannot be parsed as a bit are left out of the grouping, so they never
            ' raise events on the OPC path.
            If spsValue.SetValueOPC(meldung.Value.Adr, VerbindungAllgemein.DataValueV.Format.Bit) Then
                Dim adrOPCByte As String = spsValue.GetAdressOPCByteFromBit
                Dim bit = spsValue.GetBit
                If m_bytes.ContainsKey(adrOPCByte) Then
                    'Byte bereits vorhanden 
                    m_bytes.Item(adrOPCByte)(bit) = meldung.Value
                Else
                    ' Index bound 7 gives eight slots, bits 0 to 7.
                    Dim value(7) As Message
                    value(bit) = meldung.Value
                    m_bytes.Add(adrOPCByte, value)
                    m_oldBytes.Add(adrOPCByte, -1)
                End If
            End If
        Next
    End Sub

    Public Sub ReadMessages(ByVal gruppe As OPCUAGruppeVisMeldungen)
        For Each item As KeyValuePair(Of String, Message()) In m_bytes
            Dim value As DataValue = gruppe.ReadValue(item.Key, VerbindungAllgemein.DataValueV.Format.Int)
            ' A null read is skipped, which leaves the stored old value unchanged.
            If value IsNot Nothing Then OnChangeByte(item.Key, value.Value)
        Next
    End Sub

    Public Sub AddSPSItem(ByVal gruppe As SPSGruppeVisMeldungen)
        For Each meldung As KeyValuePair(Of Integer, Message) In m_messages
            gruppe.AddItem(meldung.Value.Adr, VerbindungAllgemein.DataValueV.Format.Bit, meldung.Value.Id)
        Next
        gruppe.SetVisMeldungen(Me)
    End Sub

    Public Sub OnChangeByte(ByVal adr As String, ByVal value As Integer)
        ' Waits at most 10 ms for the lock. If it is not acquired, this update is dropped and the
        ' next changed read delivers the state.
        If Monitor.TryEnter(Me, 10) Then
            Try
                Dim oldValue As Integer = m_oldBytes.Item(adr)
                ' An event is raised for every mapped bit, set or cleared, but only when the whole
                ' byte differs from the last value.
                If value <> oldValue Then
                    Dim meldung As Boolean
                    Dim bitwert As Byte = 1
                    m_oldBytes.Item(adr) = value
                    For index = 0 To 7
                        ' The mask walks 1, 2, 4 … 128. For example, value 5 reports bits 0 and 2
                        ' as active and every other mapped bit as inactive.
                        meldung = (value And bitwert) > 0
                        If m_bytes.Item(adr)(index) IsNot Nothing Then
                            RaiseEvent ValueMessageChange(Me, New ValueMessageChangeEvent(m_bytes.Item(adr)(index).Id, meldung))
                        End If
                        bitwert <<= 1
                    Next
                End If
            Finally
                Monitor.Exit(Me)
            End Try
        End If
    End Sub

    Public Sub OnSetMessage(ByVal iD As Integer)
        RaiseEvent ValueMessageChange(Me, New ValueMessageChangeEvent(iD, True))
    End Sub

    Public Sub OnResetMessage(ByVal iD As Integer)
        RaiseEvent ValueMessageChange(Me, New ValueMessageChangeEvent(iD, False))
    End Sub

    ''' <summary>
    ''' Swaps the grid's data source while keeping the scroll position.
    ''' </summary>
    Public Sub UpdateData(ByVal source As Object)
        Try
            Dim firstRowIndex As Integer = DataGridView1.FirstDisplayedScrollingRowIndex()

            DataGridView1.DataSource = source
            DataGridView1.Refresh()

            ' The old top row is restored only if it still exists in the new data, since assigning
            ' an index past RowCount would fail.
            If firstRowIndex >= 0 AndAlso firstRowIndex < DataGridView1.RowCount Then DataGridView1.FirstDisplayedScrollingRowIndex = firstRowIndex
        Catch ex As Exception
            m_Ausgabedialog.AddError("Fehler in UpdateData: " & ex.ToString)
        End Try
    End Sub

    Public Event CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    Private Sub DataGridView1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        RaiseEvent CellDoubleClick(sender, e)
    End Sub

    Public Event CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    Private Sub DataGridView1_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellMouseEnter
        RaiseEvent CellMouseEnter(sender, e)
    End Sub

    Private Sub DataGridView1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridView1.CellFormatting
        ' Only formatting of column 3 triggers styling, but the style is applied to the whole row
        ' through DefaultCellStyle.
        If e.ColumnIndex = 3 Then
            Try
                Dim backColor As Color = BackColorMeldung
                Dim foreColor As Color = ForeColorMeldung
                Dim Font As Font = FontMeldung
                ' Meldungstyp 2 selects warning colours and 3 selects fault colours. Any other
                ' value keeps the normal message style.
                Select Case CInt(DataGridView1.Item("Meldungstyp", e.RowIndex).Value)
                    Case 2 'Warnung
                        backColor = BackColorWarnung
                        foreColor = ForeColorWarnung
                        Font = FontWarnung
                    Case 3 'Störung
                        backColor = BackColorStoerung
                        foreColor = ForeColorStoerung
                        Font = FontStoerung
                End Select
                DataGridView1.Rows(e.RowIndex).DefaultCellStyle.BackColor = backColor
                DataGridView1.Rows(e.RowIndex).DefaultCellStyle.ForeColor = foreColor
                DataGridView1.Rows(e.RowIndex).DefaultCellStyle.Font = Font
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Holds one registered message: its Id, PLC bit address and text.
    ''' </summary>
    Private Class Message
        Public Id As Integer
        Public Adr As String
        Public Msg As String

        Public Sub New(ByVal Id As Integer, ByVal Adr As String, ByVal Msg As String)
            Me.Id = Id
            Me.Adr = Adr
            Me.Msg = Msg
        End Sub
    End Class
End Class
