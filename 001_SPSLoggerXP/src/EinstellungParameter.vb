' Keeps the logger's settings in memory and writes them to or reads them from an XML file. The
' constructor fills in defaults. SerializeXML builds a tree under a root element spslogm, with one
' child element per settings group, and saves it. DeserializeXML checks the root and the file
' version before copying values back into the properties. Both methods hand the root element to
' their event through EinstellungEventArgs, so subscribers can write or read their own elements in
' the same file.
Imports System.Xml.Linq
Imports System.Xml.XPath

Public Class EinstellungParameter
    Property Firma As String
    Property Key As String
    Property PLC_Protocol As Integer
    Property PLC_IPAdresse As String
    Property PLC_Port As Integer
    Property PLC_MpiPC As Integer
    Property PLC_MpiPLC As Integer
    Property PLC_MpiSpeed As Integer
    Property PLC_Rack As Integer
    Property PLC_Slot As Integer
    Property PLC_Timeout As Integer
    Property PLC_Intervall As Integer
    Property OPCServerPC As String
    Property OPCConnection As String
    Property OPCNamespace As String
    Property LivebitOn As Boolean
    Property LivebitAdress As String
    Property Reconnect As Boolean
    Property ConnectOnOpen As Boolean
    Property DBConnectionString As String
    Property DBDataSource As String
    Property RestoreWindows As Boolean
    Property FixWindows As Boolean
    Property WindowsMax As Boolean
    Property WindowsWidth As Integer
    Property WindowsHeight As Integer
    Property DockPanel As XElement
    Property BackColorMeldung As Color
    Property ForeColorMeldung As Color
    Property FontMeldung As Font
    Property BackColorWarnung As Color
    Property ForeColorWarnung As Color
    Property FontWarnung As Font
    Property BackColorStoerung As Color
    Property ForeColorStoerung As Color
    Property FontStoerung As Font
    Property BackColorSelect As Color
    Property ForeColorSelect As Color
    Property FontSelect As Font
    Property PrintBlackWhite As Boolean
    Property PrintFooterText As String
    Property SMTPServer As String
    Property SMTPPort As Integer
    Property SMTPUser As String
    Property SMTPPassword As String
    Property MailSender As String
    Property MailTo As String
    Property MailPriority As Integer
    Property MailEnable As Boolean
    ''' <summary>
    ''' Serialization raises this pair of events after the built-in groups are handled, so a handler
    ''' can work on the same root element that the class uses.
    ''' </summary>
    Public Event SerializeMoreXML(ByVal sender As Object, ByVal e As EinstellungEventArgs)
    Public Event DeserializeMoreXML(ByVal sender As Object, ByVal e As EinstellungEventArgs)
    Property ServerEnable As Boolean
    Property ServerPort As Integer
    ''' <summary>
    ''' These defaults stay in effect for any group that DeserializeXML skips because the group's
    ''' element is absent.
    ''' </summary>
    Public Sub New()
        Firma = "Testversion"
        Key = "Gf8Q7k/aBy"
        ' The protocol and MPI speed defaults are taken from the libnodave constants, and they are
        ' persisted as plain integers.
        PLC_Protocol = libnodave.daveProtoISOTCP
        PLC_IPAdresse = "127.0.0.1"
        PLC_Port = 102
        PLC_MpiPC = 0
        PLC_MpiPLC = 2
        PLC_MpiSpeed = libnodave.daveSpeed1500k
        PLC_Rack = 0
        PLC_Slot = 2
        PLC_Timeout = 5000
        PLC_Intervall = 100
        OPCServerPC = "opc.tcp://localhost:4845"
        OPCConnection = "S7:[S7_Verbindung]"
        OPCNamespace = "S7COM:"
        LivebitOn = False
        LivebitAdress = "M4.7"
        Reconnect = False
        ConnectOnOpen = False

        RestoreWindows = True
        FixWindows = False
        WindowsMax = False
        BackColorMeldung = Color.White
        ForeColorMeldung = Color.Black
        FontMeldung = New Font("Microsoft Sans Serif", 8)
        BackColorWarnung = Color.SandyBrown
        ForeColorWarnung = Color.Black
        FontWarnung = New Font("Microsoft Sans Serif", 8)
        BackColorStoerung = Color.Orange
        ForeColorStoerung = Color.Black
        FontStoerung = New Font("Microsoft Sans Serif", 8)
        BackColorSelect = Color.Yellow
        ForeColorSelect = Color.Black
        FontSelect = New Font("Microsoft Sans Serif", 8)
        PrintBlackWhite = False

        MailEnable = False
        ServerEnable = False
        ' DeserializeXML falls back to this same port, 9977, when the Server group cannot be read,
        ' so keep the two values in step.
        ServerPort = 9977

    End Sub

    ''' <summary>
    ''' Returns True only when the document was saved. A save error is shown to the user in a
    ''' message box instead of being rethrown.
    ''' </summary>
    Public Function SerializeXML(ByVal FileName As String, ByVal FileVersion As Integer) As Boolean
        Dim blnBack As Boolean = True
        Dim xDoc As XDocument = New XDocument()
        ' The fileversion attribute is the number that DeserializeXML later compares with its
        ' expected version.
        Dim xRoot As XElement = <spslogm anlage=<%= My.Application.Info.ProductName %> version=<%= My.Application.Info.Version %> fileversion=<%= FileVersion %>> </spslogm>

        xDoc.Add(xRoot)
        'General
        Dim xGeneral As XElement = New XElement("General")
        xRoot.Add(xGeneral)

        xGeneral.Add(<Firma><%= Firma %></Firma>)
        xGeneral.Add(<Key><%= Key %></Key>)

        Dim xPLC_Connection As XElement = New XElement("PLC_Connection")
        xRoot.Add(xPLC_Connection)

        ' The element name here is PLC_Protokoll, not the property name, and DeserializeXML reads
        ' the same name, so a rename must change both places.
        xPLC_Connection.Add(<PLC_Protokoll><%= PLC_Protocol %></PLC_Protokoll>)
        xPLC_Connection.Add(<PLC_IPAdresse><%= PLC_IPAdresse %></PLC_IPAdresse>)
        xPLC_Connection.Add(<PLC_Port><%= PLC_Port %></PLC_Port>)
        xPLC_Connection.Add(<PLC_MpiPC><%= PLC_MpiPC %></PLC_MpiPC>)
        xPLC_Connection.Add(<PLC_MpiPLC><%= PLC_MpiPLC %></PLC_MpiPLC>)
        xPLC_Connection.Add(<PLC_MpiSpeed><%= PLC_MpiSpeed %></PLC_MpiSpeed>)
        xPLC_Connection.Add(<PLC_Rack><%= PLC_Rack %></PLC_Rack>)
        xPLC_Connection.Add(<PLC_Slot><%= PLC_Slot %></PLC_Slot>)
        xPLC_Connection.Add(<PLC_Timeout><%= PLC_Timeout %></PLC_Timeout>)
        xPLC_Connection.Add(<PLC_Intervall><%= PLC_Intervall %></PLC_Intervall>)
        xPLC_Connection.Add(<OPCConnection><%= OPCConnection %></OPCConnection>)
        xPLC_Connection.Add(<OPCServerPC><%= OPCServerPC %></OPCServerPC>)
        xPLC_Connection.Add(<OPCNamespace><%= OPCNamespace %></OPCNamespace>)
        ' Booleans are written as XML text and converted back from that text when loaded.
        xPLC_Connection.Add(<LivebitOn><%= LivebitOn %></LivebitOn>)
        xPLC_Connection.Add(<LivebitAdress><%= LivebitAdress %></LivebitAdress>)
        xPLC_Connection.Add(<Reconnect><%= Reconnect %></Reconnect>)
        xPLC_Connection.Add(<ConnectOnOpen><%= ConnectOnOpen %></ConnectOnOpen>)

        Dim xDB_Connection As XElement = New XElement("DB_Connection")
        xRoot.Add(xDB_Connection)
        xDB_Connection.Add(<DBConnectionString><%= DBConnectionString %></DBConnectionString>)
        xDB_Connection.Add(<DBDataSource><%= DBDataSource %></DBDataSource>)

        Dim xDarstellung As XElement = New XElement("Darstellung")
        xRoot.Add(xDarstellung)
        xDarstellung.Add(<RestoreWindows><%= RestoreWindows %></RestoreWindows>)
        xDarstellung.Add(<FixWindows><%= FixWindows %></FixWindows>)
        xDarstellung.Add(<WindowsMax><%= WindowsMax %></WindowsMax>)
        xDarstellung.Add(<WindowsWidth><%= WindowsWidth %></WindowsWidth>)
        xDarstellung.Add(<WindowsHeight><%= WindowsHeight %></WindowsHeight>)
        ' The stored DockPanel element is added as it is, and an unset value of Nothing adds
        ' nothing. It is read back by the name DockPanel, so it only round-trips if the element
        ' has that name.
        xDarstellung.Add(DockPanel)


        Dim xServer As XElement = New XElement("Server")
        xRoot.Add(xServer)
        xServer.Add(<ServerEnable><%= ServerEnable %></ServerEnable>)
        xServer.Add(<ServerPort><%= ServerPort %></ServerPort>)
        ' Handlers receive the live root, and anything they add before Save ends up in the file.
        Dim e As EinstellungEventArgs = New EinstellungEventArgs(xRoot)
        RaiseEvent SerializeMoreXML(Me, e)
        ' The save happens last, so any exception from building the tree or from a handler
        ' propagates to the caller and is not caught here.
        Try
            xDoc.Save(FileName)

        Catch ex As Exception
            MessageBox.Show(My.Resources.Resources.Fehler_beim_Speichern_der_Datei, My.Resources.Resources.Fehler, MessageBoxButtons.OK, MessageBoxIcon.Error)
            blnBack = False
        End Try

        Return blnBack

    End Function
    ''' <summary>
    ''' FileversionLoad receives the file's version for the caller, and it is left unchanged when
    ''' the attribute is missing. Returns False on a wrong root, on the user declining, or on any
    ''' load or convert error, and each of these cases shows its own message box.
    ''' </summary>
    Public Function DeserializeXML(ByVal FileName As String, ByVal Fileversion As Integer, ByRef FileversionLoad As Integer) As Boolean
        Dim blnBack As Boolean = True
        Try
            Dim XDoc As XDocument = XDocument.Load(FileName)
            ' Any root other than spslogm is treated as a foreign format, and then no property is
            ' touched.
            Dim xRoot As XElement = XDoc.Element("spslogm")
            If xRoot IsNot Nothing Then
                Dim xAttribute As XAttribute = xRoot.Attribute("fileversion")
                If xAttribute IsNot Nothing Then FileversionLoad = xAttribute
                ' Only a file more than one version newer triggers the question. For example, with
                ' Fileversion 3, a file of version 4 loads silently, version 5 asks, and older
                ' files never ask.
                If xAttribute IsNot Nothing AndAlso CInt(xAttribute) > Fileversion + 1 Then
                    If MessageBox.Show(My.Resources.Resources.Dateiversion_ist_unterschiedlich & "." & vbCrLf & My.Resources.Resources.Erwartete_Version & ": " & Fileversion & vbCrLf & My.Resources.Resources.Version_der_Datei & ": " & xAttribute.Value.ToString & vbCrLf & vbCrLf & My.Resources.Resources.Trotzdem_laden, My.Resources.Resources.Warnung, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                        blnBack = False
                    End If

                End If
            Else
                MessageBox.Show(My.Resources.Resources.Datei_kann_nicht_geladen_werden & "." & vbCrLf & My.Resources.Resources.Falsches_Format, My.Resources.Resources.Fehler, MessageBoxButtons.OK, MessageBoxIcon.Error)
                blnBack = False
            End If

            ' Each group is read only if its element exists, so settings from an absent group keep
            ' their previous or default values.
            If blnBack Then
                Dim xGeneral As XElement = xRoot.Element("General")
                If xGeneral IsNot Nothing Then
                    ' The .Value extension returns Nothing for a missing child element, and the
                    ' implicit conversions turn that into 0 or False. Text that cannot be
                    ' converted throws, and the outer Catch handles it.
                    Firma = xGeneral.<Firma>.Value
                    Key = xGeneral.<Key>.Value
                End If

                Dim xPLC_Connection As XElement = xRoot.Element("PLC_Connection")
                If xPLC_Connection IsNot Nothing Then
                    PLC_Protocol = xPLC_Connection.<PLC_Protokoll>.Value
                    PLC_IPAdresse = xPLC_Connection.<PLC_IPAdresse>.Value
                    PLC_Port = xPLC_Connection.<PLC_Port>.Value
                    PLC_MpiPC = xPLC_Connection.<PLC_MpiPC>.Value
                    PLC_MpiPLC = xPLC_Connection.<PLC_MpiPLC>.Value
                    PLC_MpiSpeed = xPLC_Connection.<PLC_MpiSpeed>.Value
                    PLC_Rack = xPLC_Connection.<PLC_Rack>.Value
                    PLC_Slot = xPLC_Connection.<PLC_Slot>.Value
                    PLC_Timeout = xPLC_Connection.<PLC_Timeout>.Value
                    PLC_Intervall = xPLC_Connection.<PLC_Intervall>.Value
                    OPCConnection = xPLC_Connection.<OPCConnection>.Value
                    OPCServerPC = xPLC_Connection.<OPCServerPC>.Value
                    OPCNamespace = xPLC_Connection.<OPCNamespace>.Value
                    LivebitOn = xPLC_Connection.<LivebitOn>.Value
                    LivebitAdress = xPLC_Connection.<LivebitAdress>.Value
                    Reconnect = xPLC_Connection.<Reconnect>.Value
                    ConnectOnOpen = xPLC_Connection.<ConnectOnOpen>.Value
                End If

                Dim xDB_Connection As XElement = xRoot.Element("DB_Connection")
                If xDB_Connection IsNot Nothing Then
                    DBConnectionString = xDB_Connection.<DBConnectionString>.Value
                    DBDataSource = xDB_Connection.<DBDataSource>.Value
                End If

                Dim xDarstellung As XElement = xRoot.Element("Darstellung")
                If xDarstellung IsNot Nothing Then
                    RestoreWindows = xDarstellung.<RestoreWindows>.Value
                    FixWindows = xDarstellung.<FixWindows>.Value
                    WindowsMax = xDarstellung.<WindowsMax>.Value
                    WindowsWidth = xDarstellung.<WindowsWidth>.Value
                    WindowsHeight = xDarstellung.<WindowsHeight>.Value
                    ' A file without a DockPanel element sets this property to Nothing.
                    DockPanel = xDarstellung.Element("DockPanel")
                End If

                ' The Server group has its own Try block. A missing Server element causes a null
                ' reference, and a bad value fails to convert. Either case resets both server
                ' settings to their defaults and does not fail the load.
                Try
                    Dim xServer As XElement = xRoot.Element("Server")
                    ServerEnable = xServer.<ServerEnable>.Value
                    ServerPort = xServer.<ServerPort>.Value
                Catch ex As Exception
                    ServerEnable = False
                    ServerPort = 9977

                End Try

                ' The extension event is raised only after a successful version check, and after
                ' every built-in group has been applied.
                Dim e As EinstellungEventArgs = New EinstellungEventArgs(xRoot)
                RaiseEvent DeserializeMoreXML(Me, e)
            End If
        Catch ex As Exception
            MessageBox.Show(My.Resources.Resources.Fehler_beim_Laden_der_Datei, My.Resources.Resources.Fehler, MessageBoxButtons.OK, MessageBoxIcon.Error)
            blnBack = False
        End Try
        Return blnBack
    End Function
End Class
