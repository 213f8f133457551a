''' <summary>
''' Shows one PLC value in a text box, framed by a prefix and suffix text and optionally shifted by
''' a number of decimal places, and republishes every new value as typed change events. AddOPCItem
''' or AddSPSItem registers the control with a group under OPC_Adresse and keeps that group for
''' later writes. ChangeValue stores the incoming DataValue, rewrites the text and raises the
''' format-specific events before the general ValueChange. The Get methods read the stored value
''' back; the WriteValue family wraps a plain value into a DataValue and sends it through the
''' registered group. The scaling factor is fixed on Load from OPC_Kommastelle, so it applies only
''' after the control has loaded.
''' </summary>
Public Class VisLabel
    Private m_Value As Opc.Ua.DataValue = Nothing
    Private m_Faktor As Integer = 1
    Private m_OPCGruppe As OPCUAGruppeVisLabel = Nothing
    Private m_SPSGruppe As SPSGruppeVisLabel = Nothing

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        TextBox1.BackColor = Me.BackColor
        TextBox1.ForeColor = Me.ForeColor
        ' Text_Vorher and Text_Nachher are still unset auto-properties at this point and
        ' concatenate as empty, so the box shows "### " until the first value arrives.
        TextBox1.Text = Text_Vorher & "###" & Text_Nachher & " "
    End Sub

    Private Sub VisLabel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Turns the decimal shift into a divisor, e.g. Kommastelle 2 gives 10^2 = 100 and
        ' Kommastelle 0 gives 1, which disables scaling in ChangeValue.
        m_Faktor = 10 ^ OPC_Kommastelle
    End Sub

    Public Sub InitVis(ByVal sender As VisMasterStatusStrip)

    End Sub

#Region "Properties"

    <ComponentModel.Category("SPS-Verbindung")> _
    <ComponentModel.Description("SPS-Adresse (OPC-Schreibweise)")> _
    <ComponentModel.DisplayName("SPS-Adresse")> _
    Public Property OPC_Adresse As String

    <ComponentModel.Category("SPS-Verbindung")> _
    <ComponentModel.Description("Darstellungsformat")> _
    <ComponentModel.DisplayName("Format")> _
    Public Property OPC_Format As VerbindungAllgemein.DataValueV.Format = VerbindungAllgemein.DataValueV.Format.Int32

    <ComponentModel.Category("SPS-Verbindung")> _
    <ComponentModel.Description("Verschiebung Kommastelle nach links")> _
    <ComponentModel.DisplayName("Kommastelle")> _
    Public Property OPC_Kommastelle As Integer = 0

    <ComponentModel.Category("SPS-Verbindung")> _
    <ComponentModel.Description("Text vor Variable")> _
    <ComponentModel.DisplayName("Text vor Variable")> _
    Public Property Text_Vorher As String

    <ComponentModel.Category("SPS-Verbindung")> _
    <ComponentModel.Description("Text nach Variable")> _
    <ComponentModel.DisplayName("Text nach Variable")> _
    Public Property Text_Nachher As String

#End Region

#Region "Schnittstelle"

    Public Event ValueChange(ByVal Sender As Object, ByVal e As EventArgs)
    Public Event ValueIntChange(ByVal Sender As Object, ByVal e As ValueIntChangeEvent)
    Public Event ValueSingleChange(ByVal Sender As Object, ByVal e As ValueSingleChangeEvent)
    Public Event ValueStringChange(ByVal Sender As Object, ByVal e As ValueStringChangeEvent)
    Public Event ValueDateChange(ByVal Sender As Object, ByVal e As ValueDateChangeEvent)

    Public Sub AddOPCItem(ByVal gruppe As OPCUAGruppeVisLabel)
        gruppe.AddItem(Me.OPC_Adresse, Me)
        m_OPCGruppe = gruppe
    End Sub

    Public Sub AddSPSItem(ByVal gruppe As SPSGruppeVisLabel)
        gruppe.AddItem(Me.OPC_Adresse, Me.OPC_Format, Me)
        m_SPSGruppe = gruppe
    End Sub

    Public Sub ChangeValue(ByVal value As Opc.Ua.DataValue)
        m_Value = value

        ' Scaling applies only to integer-like formats; e.g. raw 1234 with factor 100 is shown as
        ' prefix & 12.34 & suffix, while other formats fall through to the unscaled display below.
        If m_Faktor > 1 Then
            If OPC_Format = VerbindungAllgemein.DataValueV.Format.Byte OrElse
                OPC_Format = VerbindungAllgemein.DataValueV.Format.Int16 OrElse
                OPC_Format = VerbindungAllgemein.DataValueV.Format.Int32 OrElse
                OPC_Format = VerbindungAllgemein.DataValueV.Format.UInt16 OrElse
                OPC_Format = VerbindungAllgemein.DataValueV.Format.UInt32 OrElse
                OPC_Format = VerbindungAllgemein.DataValueV.Format.Flag Then
                Dim wert As Single = CSng(value.Value) / m_Faktor
                TextBox1.Text = Text_Vorher & wert & Text_Nachher

                ' Update controls using event
                Dim evntF As New ValueSingleChangeEvent(wert)
                ' In the scaled path the Single event gets the divided value while the Int event
                ' below still gets the raw value.
                RaiseEvent ValueSingleChange(Me, evntF)
                Dim evntInt As New ValueIntChangeEvent(value.Value)
                RaiseEvent ValueIntChange(Me, evntInt)

                ' Skips the unscaled display and the per-format events so the text just set is not
                ' overwritten.
                GoTo WertGeaendert
            End If
        End If

        ' Reached with factor 1 or a non-integer format; the raw value is shown unchanged.
        TextBox1.Text = Text_Vorher & value.Value & Text_Nachher

        If OPC_Format = VerbindungAllgemein.DataValueV.Format.String Then
            Dim evntStr As New ValueStringChangeEvent(value.Value)
            RaiseEvent ValueStringChange(Me, evntStr)
        ElseIf OPC_Format = VerbindungAllgemein.DataValueV.Format.DBAnsicht Then
            Dim evntDate As New ValueDateChangeEvent(value.Value)
            RaiseEvent ValueDateChange(Me, evntDate)
        Else
            ' Update controls using event
            Dim evntInt As New ValueIntChangeEvent(value.Value)
            ' Every format other than String and DBAnsicht raises both the Int and the Single
            ' event, here both with the unscaled value.
            RaiseEvent ValueIntChange(Me, evntInt)
            Dim evntF As New ValueSingleChangeEvent(value.Value)
            RaiseEvent ValueSingleChange(Me, evntF)
        End If

WertGeaendert:
        Dim evnt As New EventArgs()
        ' Raised last on every path, after the text and the typed events are up to date.
        RaiseEvent ValueChange(Me, evnt)
    End Sub

    Public Sub WriteValue(ByVal value As Opc.Ua.DataValue)
        ' The SPS group wins if both were registered; with neither registered the write does
        ' nothing.
        If Not m_SPSGruppe Is Nothing Then
            m_SPSGruppe.WriteValue(Me.OPC_Adresse, Me.OPC_Format, value)
        ElseIf Not m_OPCGruppe Is Nothing Then
            m_OPCGruppe.WriteValue(Me.OPC_Adresse, Me.OPC_Format, value)
        End If
    End Sub
    Public Sub WriteValueZahl(ByVal zahl As Integer)
        Dim value As New Opc.Ua.DataValue
        value.Value = zahl
        WriteValue(value)
    End Sub
    Public Sub WriteValueText(ByVal text As String)
        Dim value As New Opc.Ua.DataValue
        ' A Nothing text is sent as an empty string instead.
        If text Is Nothing Then
            value.Value = ""
        Else
            value.Value = text
        End If
        WriteValue(value)
    End Sub
    Public Sub WriteValueDate(ByVal datum As Date)
        Dim value As New Opc.Ua.DataValue
        value.Value = datum
        WriteValue(value)
    End Sub

    Public Function GetValueInt() As Integer
        If m_Value Is Nothing Then
            Return 0
        Else
            ' Returns the raw stored value without the decimal shift, and 0 before any value has
            ' arrived.
            Return m_Value.Value
        End If
    End Function

    Public Function GetValueSingle() As Single
        If m_Value Is Nothing Then
            Return 0
        Else
            ' Divides by the same factor as the display, so it matches the text shown for scaled
            ' integer formats.
            Return CSng(m_Value.Value) / m_Faktor
        End If
    End Function

    Public Function GetValueString() As String
        If m_Value Is Nothing Then
            Return ""
        Else
            Return m_Value.Value
        End If
    End Function

    Public Function GetValueDate() As Date
        If m_Value Is Nothing Then
            ' Nothing as a Date is its default value, returned before any value has arrived.
            Return Nothing
        Else
            Return m_Value.Value
        End If
    End Function

#End Region

    Public Overrides Function ToString() As String
        ' Appends the control name and PLC address so instances can be told apart in lists and
        ' debug output.
        Return MyBase.ToString & " " & Name & " " & OPC_Adresse
    End Function

End Class

Public Class ValueIntChangeEvent
    Inherits System.EventArgs
    Public value As Integer
    Public Sub New(ByVal value As Integer)
        Me.value = value
    End Sub
End Class

Public Class ValueSingleChangeEvent
    Inherits System.EventArgs
    Public value As Single
    Public Sub New(ByVal value As Single)
        Me.value = value
    End Sub
End Class

Public Class ValueStringChangeEvent
    Inherits System.EventArgs
    Public value As String
    Public Sub New(ByVal value As String)
        Me.value = value
    End Sub
End Class

Public Class ValueDateChangeEvent
    Inherits System.EventArgs
    Public value As Date
    Public Sub New(ByVal value As Date)
        Me.value = value
    End Sub
End Class

''' <summary>
''' Carries a message number together with its boolean state.
''' </summary>
Public Class ValueMessageChangeEvent
    Inherits System.EventArgs
    Public messageID As Integer
    Public value As Boolean
    Public Sub New(ByVal messageID As Integer, ByVal value As Boolean)
        Me.messageID = messageID
        Me.value = value
    End Sub
End Class
