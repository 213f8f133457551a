' The libraries' short example: against the stand-in OPC UA server and PLC (stubs/Simulator, started
' first) it prints an item's changes, reads and writes on both. Enter ends it.
Module Beispiel

    ''' <summary>
    ''' An OPC UA group whose items print their changes.
    ''' </summary>
    Class DruckGruppe
        Inherits OPCVerbindung.OPCUAGruppe

        Sub New(ByVal client As OPCVerbindung.OPCUAClient)
            MyBase.New(client)
        End Sub

        ''' <summary>
        ''' ItemID is passed as both the first and the second argument. The callback prints the
        ''' handle it receives and value.Value.
        ''' </summary>
        Function AddDruckItem(ByVal ItemID As String) As Object
            Return AddItem(ItemID, ItemID, Sub(handle, value) Console.WriteLine("OPC UA " & CStr(handle) & " = " & CStr(value.Value)))
        End Function
    End Class

    Sub Main()
        Dim opc As New OPCVerbindung.OPCUAClient()
        AddHandler opc.NewMessage, Sub(s, e) Console.WriteLine(e.typ.ToString() & ": " & e.message)
        ' AndAlso runs SetNamespace only after a successful Connect. If either call fails, the OPC
        ' UA part is skipped, but the PLC part below still runs.
        If opc.Connect("opc.tcp://localhost:4845") AndAlso opc.SetNamespace("S7COM:") Then
            Dim gruppe As New DruckGruppe(opc)
            gruppe.Init("Beispiel", "", Nothing)
            gruppe.AddDruckItem("Temperatur")
            ' The write comes first, so the read on the next line returns what the server holds
            ' after it.
            gruppe.WriteValue("Sollwert", DataValueV.Format.Int, New Opc.Ua.DataValue(42))
            Console.WriteLine("OPC UA Sollwert gelesen: " & CStr(gruppe.ReadValue("Sollwert", DataValueV.Format.Int).Value))
        End If

        ' The dialog object only carries the connection settings here; it is never shown.
        Dim einstellungen As New SPSVerbindung.DialogEinstellungenSPS()
        einstellungen.p_nSPSProtokoll = libnodave.daveProtoISOTCP
        einstellungen.p_strSPSIpAdress = "127.0.0.1"
        ' 102 is the ISO-on-TCP port that S7 controllers listen on.
        einstellungen.p_nSPSPort = 102
        einstellungen.p_nSPSSlot = 2
        einstellungen.p_nSPSTimeout = 5000000
        einstellungen.p_nSPSIntervall = 100
        Dim sps As New SPSVerbindung.SPSClient(einstellungen)
        AddHandler sps.NewMessage, Sub(s, e) Console.WriteLine(e.typ.ToString() & ": " & e.message)
        If sps.Connect() Then
            Dim direkt As New SPSVerbindung.SPSGruppeDirekt(sps)
            direkt.Init("Beispiel", Nothing)
            direkt.WriteValue("MW2", DataValueV.Format.Int16, New Opc.Ua.DataValue(CShort(1234)))
            Console.WriteLine("SPS MB0 = " & CStr(direkt.ReadValue("MB0", DataValueV.Format.Byte).Value))
            Console.WriteLine("SPS MW2 = " & CStr(direkt.ReadValue("MW2", DataValueV.Format.Int16).Value))
            ' "MB0,4" reads four bytes starting at MB0. MW2 covers MB2 and MB3, so the last two
            ' bytes hold the word written above.
            Console.WriteLine("SPS MB0..MB3 = " & BitConverter.ToString(direkt.ReadManyValue("MB0,4", DataValueV.Format.Bytes)))
        End If

        Console.WriteLine("Enter beendet das Beispiel.")
        Console.ReadLine()
        opc.Disconnect()
    End Sub
End Module
