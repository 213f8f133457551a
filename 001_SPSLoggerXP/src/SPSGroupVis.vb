Imports System.Threading
Imports System.Net.Sockets

Imports Opc

Imports SPSVerbindung
Imports OPCVerbindung
Imports SPSVerbindung.CMemory

''' <summary>
''' Vis Klasse der OPC Gruppen
''' </summary>
''' <remarks></remarks>
Public Class SPSGruppeVisLabel
    Inherits SPSVerbindung.SPSGruppe

    Public Sub New(ByVal client As SPSVerbindung.SPSClient)
        MyBase.New(client)
    End Sub

    ''' <summary>
    ''' Fügt einen Item der Gruppe hinzu 
    ''' </summary>
    ''' <param name="ItemID">Adresse des Items</param>
    ''' <param name="objReference">Referenz auf Item. Dieses Objekt muss auch bei DataChange als ClientHandle übergeben werden!</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function AddItem(ByVal ItemID As String, format As VerbindungAllgemein.DataValueV.Format, ByVal objReference As Object)

        ' The reference given here comes back as clientHandle in OnDataChange. Only a VisLabel
        ' is shown, and any other object is ignored without a message.
        Return MyBase.AddItemIntern(ItemID, format, objReference, New OnDataChangeDelegate(AddressOf OnDataChange))

    End Function

    ''' <summary>
    ''' Wird aufgerufen, wenn der Wert des Items sich geändert hat.
    ''' </summary>
    ''' <param name="clientHandle">Referenz auf Item</param>
    ''' <param name="value">Wert des Items</param>
    ''' <remarks></remarks>
    Private Sub OnDataChange(ByVal clientHandle As Object, ByVal value As DataValue)

        Try
            ' Driver callbacks arrive off the GUI thread. Invoke re-enters this method on the
            ' GUI thread and blocks the driver thread until the label is updated.
            If (m_form.InvokeRequired) Then
                ' aufruf als Thread (vom Treiber )
                m_form.Invoke(New OnDataChangeDelegate(AddressOf OnDataChange), clientHandle, value)
            Else
                ' aufruf vom User
                If (TypeOf clientHandle Is VisLabel) Then
                    ' ChangeValue takes an OPC UA DataValue, so the raw value is wrapped. Only
                    ' Value is set.
                    Dim val As New Opc.Ua.DataValue
                    val.Value = value.m_value
                    'Natürlich nerv das, das aus jeden Wert, OPC UA zu machen, aber für den Anfang muss es so gehen.
                    Dim myLabel As VisLabel = CType(clientHandle, VisLabel)
                    myLabel.ChangeValue(val)
                End If
            End If
        Catch ex As Exception
            ' Errors are reported through the client and not thrown back to the driver.
            m_SPSClient.SendError("Error SPS OnDataChange on Object " & clientHandle.ToString & ": " & ex.Message)
        End Try
    End Sub

End Class

''' <summary>
''' Vis Klasse der OPC Gruppen
''' </summary>
''' <remarks></remarks>
Public Class SPSGruppeVisValue
    Inherits SPSVerbindung.SPSGruppe

    Public Sub New(ByVal client As SPSVerbindung.SPSClient)
        MyBase.New(client)

    End Sub

    ''' <summary>
    ''' Fügt einen Item der Gruppe hinzu 
    ''' </summary>
    ''' <param name="ItemID">Adresse des Items</param>
    ''' <param name="objReference">Referenz auf Item. Dieses Objekt muss auch bei DataChange als ClientHandle übergeben werden!</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function AddItem(ByVal ItemID As String, format As VerbindungAllgemein.DataValueV.Format, ByVal objReference As Object)

        ' The reference must be a VisValue, or data changes for this item are ignored.
        Return MyBase.AddItemIntern(ItemID, format, objReference, New OnDataChangeDelegate(AddressOf OnDataChange))

    End Function

    ''' <summary>
    ''' Wird aufgerufen, wenn der Wert des Items sich geändert hat.
    ''' </summary>
    ''' <param name="clientHandle">Referenz auf Item</param>
    ''' <param name="value">Wert des Items</param>
    ''' <remarks></remarks>
    Private Sub OnDataChange(ByVal clientHandle As Object, ByVal value As DataValue)

        Try
            ' Same marshalling as for labels: Invoke blocks the driver thread until the GUI
            ' has handled the value.
            If (m_form.InvokeRequired) Then
                ' aufruf als Thread (vom Treiber )
                m_form.Invoke(New OnDataChangeDelegate(AddressOf OnDataChange), clientHandle, value)
            Else
                ' aufruf vom User
                If (TypeOf clientHandle Is VisValue) Then
                    ' Only the raw value is carried over into the OPC UA DataValue.
                    Dim val As New Opc.Ua.DataValue
                    val.Value = value.m_value
                    Dim myValue As VisValue = CType(clientHandle, VisValue)
                    myValue.ChangeValue(val)
                End If
            End If
        Catch ex As Exception
            m_SPSClient.SendError("Error SPS VisValue OnDataChange on Object " & clientHandle.ToString & ": " & ex.Message)
        End Try
    End Sub
End Class

''' <summary>
''' Vis Klasse der OPC Gruppen
''' </summary>
''' <remarks></remarks>
Public Class SPSGruppeVisMeldungen
    Inherits SPSVerbindung.SPSGruppe

    ''' <summary>
    ''' Must be set through SetVisMeldungen before the first data change, because OnDataChange
    ''' calls it without a check.
    ''' </summary>
    Private m_VisMeldungen As VisMeldungen = Nothing

    Public Sub New(ByVal client As SPSVerbindung.SPSClient)
        MyBase.New(client)

    End Sub


    ''' <summary>
    ''' Fügt einen Item der Gruppe hinzu 
    ''' </summary>
    ''' <param name="ItemID">Adresse des Items</param>
    ''' <param name="objReference">Referenz auf Item. Dieses Objekt muss auch bei DataChange als ClientHandle übergeben werden!</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function AddItem(ByVal ItemID As String, format As VerbindungAllgemein.DataValueV.Format, ByVal objReference As Object)

        ' For this group the reference must be an integer message number, since OnDataChange
        ' converts it with CInt.
        Return MyBase.AddItemIntern(ItemID, format, objReference, New OnDataChangeDelegate(AddressOf OnDataChange))

    End Function

    Public Sub SetVisMeldungen(ByVal vis As VisMeldungen)

        m_VisMeldungen = vis

    End Sub

    ''' <summary>
    ''' Wird aufgerufen, wenn der Wert des Items sich geändert hat.
    ''' </summary>
    ''' <param name="clientHandle">Referenz auf Item</param>
    ''' <param name="value">Wert des Items</param>
    ''' <remarks></remarks>
    Private Sub OnDataChange(ByVal clientHandle As Object, ByVal value As DataValue)

        Try
            If (m_form.InvokeRequired) Then
                ' aufruf als Thread (vom Treiber )
                m_form.Invoke(New OnDataChangeDelegate(AddressOf OnDataChange), clientHandle, value)
            Else
                ' aufruf vom User
                If (CType(value.m_value, Integer) = 1) Then
                    m_VisMeldungen.OnSetMessage(CInt(clientHandle))
                Else
                    m_VisMeldungen.OnResetMessage(CInt(clientHandle))
                End If
            End If
        Catch ex As Exception
            m_SPSClient.SendError("Error SPS OnDataChange on Object " & clientHandle.ToString & ": " & ex.Message)
        End Try
    End Sub

End Class
