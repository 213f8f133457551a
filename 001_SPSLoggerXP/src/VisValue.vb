' Wraps one PLC variable, addressed by OPC_Adresse, and passes its value between a connection
' group and event subscribers. AddOPCItem or AddSPSItem registers the object with a group and
' fixes the scaling factor from OPC_Kommastelle, so address, format and decimal places must be set
' first. The group delivers new readings through ChangeValue, which stores them, raises the typed
' events and then ValueChange. The Write methods wrap a value in a DataValue and hand it back to
' whichever group was registered.
Imports Opc

Public Class VisValue
    Implements ICloneable

    ''' <summary>
    ''' Adresse der SPS Variable
    ''' </summary>
    Public Property OPC_Adresse As String
    ''' <summary>
    ''' Datenformat der Adresse / Siehe VerbindungAllgemein.DataValueV
    ''' </summary>
    Public Property OPC_Format As VerbindungAllgemein.DataValueV.Format = VerbindungAllgemein.DataValueV.Format.Int32
    Public Property OPC_Kommastelle As Integer = 0
    ''' <summary>
    ''' Last reading from ChangeValue; Nothing until the first reading arrives, which makes every
    ''' getter return its default.
    ''' </summary>
    Private m_Value As Opc.Ua.DataValue = Nothing
    ''' <summary>
    ''' Divisor for scaled integers, 10 to the power of OPC_Kommastelle; stays 1, meaning no
    ''' scaling, until a group is added.
    ''' </summary>
    Private m_Faktor As Integer = 1
    ''' <summary>
    ''' The value that the last ValueSingleChange carried, scaled or not as ChangeValue decided.
    ''' </summary>
    Private m_ValueSingle As Single = 0
    ''' <summary>
    ''' Set by AddOPCItem and used by WriteValue only when no SPS group is set.
    ''' </summary>
    Private m_OPCGruppe As OPCUAGruppeVisValue = Nothing
    Private m_SPSGruppe As SPSGruppeVisValue = Nothing


    ''' <summary>
    ''' Wert wurde verändert
    ''' </summary>
    Public Event ValueChange(ByVal Sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Wert vom Typ Int wurde verändert
    ''' </summary>
    Public Event ValueIntChange(ByVal Sender As Object, ByVal e As ValueIntChangeEvent)

    ''' <summary>
    ''' Wert vom Typ Single(Float) wurde verändert
    ''' </summary>
    Public Event ValueSingleChange(ByVal Sender As Object, ByVal e As ValueSingleChangeEvent)

    ''' <summary>
    ''' Wert vom Typ String wurde verändert
    ''' </summary>
    Public Event ValueStringChange(ByVal Sender As Object, ByVal e As ValueStringChangeEvent)

    ''' <summary>
    ''' Wert vom Typ DateTime wurde verändert
    ''' </summary>
    Public Event ValueDateChange(ByVal Sender As Object, ByVal e As ValueDateChangeEvent)

    ''' <summary>
    ''' Computing the factor here means later changes to OPC_Kommastelle have no effect until the
    ''' item is added again; for example, 2 decimal places gives 100.
    ''' </summary>
    Public Sub AddOPCItem(ByVal gruppe As OPCUAGruppeVisValue)
        gruppe.AddItem(OPC_Adresse, Me)
        m_OPCGruppe = gruppe
        m_Faktor = 10 ^ OPC_Kommastelle
    End Sub

    Public Sub AddSPSItem(ByVal gruppe As SPSGruppeVisValue)
        gruppe.AddItem(OPC_Adresse, OPC_Format, Me)
        m_SPSGruppe = gruppe
        m_Faktor = 10 ^ OPC_Kommastelle
    End Sub

    ''' <summary>
    ''' m_Value is assigned before any event fires, so handlers that call the getters already see
    ''' the new reading.
    ''' </summary>
    Public Sub ChangeValue(ByVal value As Opc.Ua.DataValue)
        m_Value = value
        ' Wenn wir eine Float  in int umwandeln müssen
        If m_Faktor > 1 AndAlso (OPC_Format = VerbindungAllgemein.DataValueV.Format.Int16 OrElse OPC_Format = VerbindungAllgemein.DataValueV.Format.Int32 OrElse OPC_Format = VerbindungAllgemein.DataValueV.Format.Int64 OrElse OPC_Format = VerbindungAllgemein.DataValueV.Format.UInt16 OrElse OPC_Format = VerbindungAllgemein.DataValueV.Format.UInt32 OrElse OPC_Format = VerbindungAllgemein.DataValueV.Format.UInt64 OrElse OPC_Format = VerbindungAllgemein.DataValueV.Format.ByteArray) Then
            Dim ee As New ValueSingleChangeEvent(CSng(value.Value) / m_Faktor)
            m_ValueSingle = ee.value
            RaiseEvent ValueSingleChange(Me, ee)
            Dim eee As New ValueIntChangeEvent(CInt(value.Value))
            RaiseEvent ValueIntChange(Me, eee)
        ElseIf OPC_Format = VerbindungAllgemein.DataValueV.Format.Text Then
            Dim ee As New ValueStringChangeEvent(CStr(value.Value))
            RaiseEvent ValueStringChange(Me, ee)
        ElseIf OPC_Format = VerbindungAllgemein.DataValueV.Format.DateValue Then
            Dim ee As New ValueDateChangeEvent(CDate(value.Value))
            RaiseEvent ValueDateChange(Me, ee)
        Else
            ' Ansonsten ändern wir einfach den Wert der Variable
            ' und haben dazu auch einen Zugriff direkt aus der Variable
            RaiseEvent ValueIntChange(Me, New ValueIntChangeEvent(CInt(value.Value)))
            m_ValueSingle = CSng(value.Value)
            RaiseEvent ValueSingleChange(Me, New ValueSingleChangeEvent(CSng(value.Value)))
        End If
        ' ValueChange is raised last for every format, after the type-specific event.
        Dim e As New EventArgs()
        RaiseEvent ValueChange(Me, e)
    End Sub

    ''' <summary>
    ''' The SPS group takes precedence; if no group was added, the write is silently dropped.
    ''' </summary>
    Public Sub WriteValue(ByVal value As Opc.Ua.DataValue)
        If m_SPSGruppe Is Nothing = False Then
            m_SPSGruppe.WriteValue(OPC_Adresse, OPC_Format, value)
        ElseIf m_OPCGruppe Is Nothing = False Then
            m_OPCGruppe.WriteValue(OPC_Adresse, OPC_Format, value)
        End If
    End Sub

    ''' <summary>
    ''' The number is written as given, without multiplying by the factor, so scaled variables
    ''' expect the raw fixed-point value.
    ''' </summary>
    Public Sub WriteValueZahl(ByVal zahl As Integer)
        Dim datawert As New Opc.Ua.DataValue
        datawert.Value = zahl
        WriteValue(datawert)
    End Sub

    Public Sub WriteValueText(ByVal text As String)
        Dim datawert As New Opc.Ua.DataValue
        ' Nothing is sent as an empty string.
        If text Is Nothing Then
            datawert.Value = ""
        Else
            datawert.Value = text
        End If
        WriteValue(datawert)
    End Sub

    Public Sub WriteValueDate(ByVal datum As DateTime)
        Dim datawert As New Opc.Ua.DataValue
        datawert.Value = datum
        WriteValue(datawert)
    End Sub

    Public Function GetValueInt() As Integer
        If m_Value Is Nothing Then
            Return 0
        Else
            ' Returns the raw, unscaled reading, implicitly converted to Integer.
            Return m_Value.Value
        End If
    End Function

    Public Function GetValueSingle() As Single
        If m_Value Is Nothing Then
            Return 0
        Else
            Return m_ValueSingle
        End If
    End Function

    Public Function GetValueString() As String
        If m_Value Is Nothing Then
            Return ""
        Else
            Return CStr(m_Value.Value)
        End If
    End Function

    Public Function GetValueDate() As Date
        If m_Value Is Nothing Then
            ' Returns the default Date value before any reading arrives.
            Return Nothing
        Else
            Return CDate(m_Value.Value)
        End If
    End Function

    Public Overrides Function ToString() As String
        Return MyBase.ToString & " " & OPC_Adresse
    End Function

    ''' <summary>
    ''' Copies only configuration; the clone has no group, value, factor or event handlers and must
    ''' be added to a group before it receives or writes values.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim neuerItem As New VisValue
        neuerItem.OPC_Adresse = OPC_Adresse
        neuerItem.OPC_Format = OPC_Format
        neuerItem.OPC_Kommastelle = OPC_Kommastelle
        Return neuerItem
    End Function

End Class
