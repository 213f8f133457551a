<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Helpers
    ''' <summary>
    ''' Waits until the condition holds or a generous deadline has passed (polling, no timing).
    ''' </summary>
    Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        For i As Integer = 1 To 600
            Application.DoEvents()
            If condition() Then Return True
            Threading.Thread.Sleep(50)
        Next
        Return condition()
    End Function

    Function Res(ByVal assemblyType As Type, ByVal name As String) As String
        Return New Resources.ResourceManager(assemblyType.Assembly.GetName().Name & ".Resources", assemblyType.Assembly).GetString(name)
    End Function

    Function SPSText(ByVal name As String) As String
        Return Res(GetType(SPSClient), name)
    End Function

    Function PlcSettings(ByVal port As Integer, ByVal slot As Integer) As DialogEinstellungenSPS
        Dim dlg As New DialogEinstellungenSPS
        dlg.p_nSPSProtokoll = libnodave.daveProtoISOTCP
        dlg.p_strSPSIpAdress = "127.0.0.1"
        dlg.p_nSPSPort = port
        dlg.p_nSPSRack = 0
        dlg.p_nSPSSlot = slot
        dlg.p_nSPSTimeout = 5000000
        dlg.p_nSPSIntervall = 20
        dlg.p_nMpiSpeed = libnodave.daveSpeed187k
        Return dlg
    End Function
End Module
