Imports Opc
Imports Opc.Ua
Imports OPCVerbindung

Imports System.Threading
Imports System.Net.Sockets

''' <summary>
''' Vis Klasse der OPC Gruppen
''' </summary>
''' <remarks></remarks>
Public Class OPCUAGruppeVisLabel
    Inherits OPCVerbindung.OPCUAGruppe

    Public Sub New(ByVal OPCUAServer As OPCVerbindung.OPCUAClient)
        MyBase.New(OPCUAServer)

    End Sub


    ''' <summary>
    ''' Fügt einen Item der Gruppe hinzu 
    ''' </summary>
    ''' <param name="ItemID">Adresse des Items</param>
    ''' <param name="objReference">Referenz auf Item. Dieses Objekt muss auch bei DataChange als ClientHandle übergeben werden!</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function AddItem(ByVal ItemID As String, ByVal objReference As Object)

        ' The reference comes back as clientHandle, and only a VisLabel is updated.
        Return MyBase.AddItem(ItemID, objReference, New Siemens.OpcUA.valueChanged(AddressOf OnDataChange))

    End Function

    ''' <summary>
    ''' Wird aufgerufen, wenn der Wert des Items sich geändert hat.
    ''' </summary>
    ''' <param name="clientHandle">Referenz auf Item</param>
    ''' <param name="value">Wert des Items</param>
    ''' <remarks></remarks>
    Private Sub OnDataChange(ByVal clientHandle As Object, ByVal value As DataValue)

        Try
            ' BeginInvoke queues the update and returns at once, so the OPC UA callback thread
            ' never waits for the GUI. An error in the queued call is caught by this method's
            ' own Try on the GUI thread.
            If (m_form.InvokeRequired) Then
                ' aufruf als Thread (vom Treiber )
                m_form.BeginInvoke(New Siemens.OpcUA.valueChanged(AddressOf OnDataChange), clientHandle, value)
            Else
                ' aufruf vom User
                If (TypeOf clientHandle Is VisLabel) Then
                    ' The OPC UA value is passed on unchanged, with its status and timestamps.
                    CType(clientHandle, VisLabel).ChangeValue(value)
                End If
            End If
        Catch ex As Exception
            m_OPCUAClient.SendError("Error OPC VisLabel DataChange: " + ex.Message)
        End Try
    End Sub

End Class

''' <summary>
''' Vis Klasse der OPC Gruppen
''' </summary>
''' <remarks></remarks>
Public Class OPCUAGruppeVisValue
    Inherits OPCVerbindung.OPCUAGruppe

    Public Sub New(ByVal OPCUAServer As OPCVerbindung.OPCUAClient)
        MyBase.New(OPCUAServer)

    End Sub


    ''' <summary>
    ''' Fügt einen Item der Gruppe hinzu 
    ''' </summary>
    ''' <param name="ItemID">Adresse des Items</param>
    ''' <param name="objReference">Referenz auf Item. Dieses Objekt muss auch bei DataChange als ClientHandle übergeben werden!</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function AddItem(ByVal ItemID As String, ByVal objReference As Object)

        ' The reference comes back as clientHandle, and only a VisValue is updated.
        Return MyBase.AddItem(ItemID, objReference, New Siemens.OpcUA.valueChanged(AddressOf OnDataChange))

    End Function

    ''' <summary>
    ''' Wird aufgerufen, wenn der Wert des Items sich geändert hat.
    ''' </summary>
    ''' <param name="clientHandle">Referenz auf Item</param>
    ''' <param name="value">Wert des Items</param>
    ''' <remarks></remarks>
    Private Sub OnDataChange(ByVal clientHandle As Object, ByVal value As DataValue)

        Try
            ' Queued with BeginInvoke, so a busy GUI does not hold up the subscription thread.
            If (m_form.InvokeRequired) Then
                ' aufruf als Thread (vom Treiber )
                m_form.BeginInvoke(New Siemens.OpcUA.valueChanged(AddressOf OnDataChange), clientHandle, value)
            Else
                ' aufruf vom User
                If (TypeOf clientHandle Is VisValue) Then
                    CType(clientHandle, VisValue).ChangeValue(value)
                End If
            End If
        Catch ex As Exception
            m_OPCUAClient.SendError("Error OPC VisValue OnDataChange: " + ex.Message)
        End Try
    End Sub

End Class

''' <summary>
''' Vis Klasse der OPC Gruppen
''' </summary>
''' <remarks></remarks>
Public Class OPCUAGruppeVisMeldungen
    Inherits OPCVerbindung.OPCUAGruppe

    ''' <summary>
    ''' OnDataChange relies on this being set before data changes arrive. ReadItems does nothing
    ''' while it is Nothing.
    ''' </summary>
    Private m_VisMeldungen As VisMeldungen = Nothing

    Public Sub New(ByVal OPCUAServer As OPCVerbindung.OPCUAClient)
        MyBase.New(OPCUAServer)

    End Sub

    ''' <summary>
    ''' Fügt einen Item der Gruppe hinzu 
    ''' </summary>
    ''' <param name="ItemID">Adresse des Items</param>
    ''' <param name="objReference">Referenz auf Item. Dieses Objekt muss auch bei DataChange als ClientHandle übergeben werden!</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function AddItem(ByVal ItemID As String, ByVal objReference As Object)

        ' Here the reference must be a String key, because OnDataChange passes it to
        ' OnChangeByte together with the value converted to Integer.
        Return MyBase.AddItem(ItemID, objReference, New Siemens.OpcUA.valueChanged(AddressOf OnDataChange))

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
            ' A value that does not convert to Integer is reported as an error and does not
            ' reach VisMeldungen.
            If (m_form.InvokeRequired) Then
                ' aufruf als Thread (vom Treiber )
                m_form.BeginInvoke(New Siemens.OpcUA.valueChanged(AddressOf OnDataChange), clientHandle, value)
            Else
                ' aufruf vom User
                If value.Value Is Nothing Then Throw New InvalidCastException("no value")
                m_VisMeldungen.OnChangeByte(CType(clientHandle, String), CInt(value.Value))
            End If
        Catch ex As Exception
            m_OPCUAClient.SendError("Error OPC VisMeldungen DataChange: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lets VisMeldungen read all its messages once through this group.
    ''' </summary>
    Public Sub ReadItems()

        If (Not m_VisMeldungen Is Nothing) Then
            m_VisMeldungen.ReadMessages(Me)
        End If


    End Sub
End Class
