' Stand-in PLC and OPC UA server as a console program.
' Arguments: [PLC port=102] [rack=0] [slot=2] [OPC UA port=4845]
' Commands on standard input: set ADDRESS VALUE | get ADDRESS | opc ID VALUE | opcget ID | stop | start | quit
Module Program
    Sub Main(ByVal args As String())
        Dim plcPort As Integer = If(args.Length > 0, CInt(args(0)), 102)
        Dim plc As New PlcServer(plcPort, If(args.Length > 1, CInt(args(1)), 0), If(args.Length > 2, CInt(args(2)), 2))
        plc.Start()
        Console.WriteLine("PLC: 127.0.0.1 port " & plc.Port & ", rack " & plc.Rack & ", slot " & plc.Slot)
        Dim uaServer As New OpcServer(If(args.Length > 3, CInt(args(3)), 4845))
        uaServer.Start()
        Console.WriteLine("OPC UA: opc.tcp://localhost:" & uaServer.Port & ", namespace S7COM:")
        Do
            Dim line As String = Console.ReadLine()
            If line Is Nothing Then
                Thread.Sleep(Timeout.Infinite)
            End If
            Dim p As String() = line.Trim.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If p.Length = 0 Then Continue Do
            Select Case p(0).ToLower
                Case "set"
                    Console.WriteLine(If(p.Length = 3 AndAlso plc.SetValue(p(1), p(2)), "ok", "usage: set ADDRESS VALUE (e.g. set MB0 42)"))
                Case "get"
                    Console.WriteLine(If(p.Length = 2, plc.GetValue(p(1)), Nothing))
                Case "opc"
                    Console.WriteLine(If(p.Length = 3, "ok", "usage: opc ID VALUE (e.g. opc Temperatur 21.5)"))
                    If p.Length = 3 Then uaServer.SetValue(p(1), p(2))
                Case "opcget"
                    Console.WriteLine(If(p.Length = 2, Opc.Ua.Wire.Encode(uaServer.GetNode(New Opc.Ua.NodeId(p(1), 1US).ToString())), Nothing))
                Case "stop"
                    plc.Stop()
                    Console.WriteLine("PLC stopped")
                Case "start"
                    plc.Start()
                    Console.WriteLine("PLC started")
                Case "quit"
                    Exit Do
                Case Else
                    Console.WriteLine("commands: set ADDRESS VALUE | get ADDRESS | opc ID VALUE | opcget ID | stop | start | quit")
            End Select
        Loop
    End Sub
End Module
