Option Strict On
Option Explicit On
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Dialog that edits the server address, PLC connection and namespace through its three properties.
''' </summary>
Public Class DialogFindOPCServer
    Private _p_strOPCServerPC As String
    Private _p_strSPSVerbindung As String
    Private _p_strOPCNamespace As String

    Public Property p_strOPCServerPC() As String
        Get
            Return _p_strOPCServerPC
        End Get
        Set(ByVal value As String)
            _p_strOPCServerPC = value
        End Set
    End Property

    Public Property p_strSPSVerbindung() As String
        Get
            Return _p_strSPSVerbindung
        End Get
        Set(ByVal value As String)
            _p_strSPSVerbindung = value
        End Set
    End Property

    Public Property p_strOPCNamespace() As String
        Get
            Return _p_strOPCNamespace
        End Get
        Set(ByVal value As String)
            _p_strOPCNamespace = value
        End Set
    End Property

    '-----------------------------------------------------------------------------
    ' Event          : Form_Load
    ' Datum          : 16.06.2015
    ' Beschreibung   : Versorgung aller Form-Elemente mit Daten beim „Laden" des Formulars
    '-----------------------------------------------------------------------------
    Private Sub DialogFindOPCServer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The caller must set the properties before the dialog is shown, because they are read
        ' only here.
        tbServerPC.Text = p_strOPCServerPC
        tbVerbindung.Text = p_strSPSVerbindung
        tbNamespace.Text = p_strOPCNamespace
    End Sub

    '-----------------------------------------------------------------------------
    ' Event          : bOK_Click
    ' Datum          : 16.06.2015
    ' Beschreibung   : Versorgung aller Public-Properties mit Form-Daten beim "OK"-Buttonklick
    '-----------------------------------------------------------------------------
    Private Sub bOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bOK.Click
        ' The check must run before the copy because it rewrites tbServerPC, so the caller
        ' receives the completed address, not the raw input. The properties change only when the
        ' check passes, and Cancel leaves them as they were.
        If (URLPruefen()) Then
            p_strOPCServerPC = tbServerPC.Text
            p_strOPCNamespace = tbNamespace.Text
            p_strSPSVerbindung = tbVerbindung.Text
            Me.Close()
        End If
    End Sub

    '-----------------------------------------------------------------------------
    ' Event          : bCancel_Click
    ' Datum          : 16.06.2015
    ' Beschreibung   : Schließen des Formulars beim "Abbrechen"-Buttonklick
    '-----------------------------------------------------------------------------
    Private Sub bCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bCancel.Click
        'Formular schließen
        Me.Close()
    End Sub

    '-----------------------------------------------------------------------------
    ' Funktion       : URLPruefen
    ' Datum          : 16.06.2015
    ' Beschreibung   : Überprüfen der Eingabe Server-PC URL, rückgabe als Boolean
    '-----------------------------------------------------------------------------
    Private Function URLPruefen() As Boolean
        Dim temp_sarray_URL_Teile() As String
        ' An empty field becomes the full default address, which still goes through the
        ' well-formed check below.
        If tbServerPC.TextLength = 0 Then
            tbServerPC.Text = "opc.tcp://localhost:4845"
        Else
            'Wenn der Text im Server PC Textfeld opc.tcp:// nicht enthält, dann Anfangstext vorsetzen.
            If Not tbServerPC.Text.Contains("opc.tcp://") Then
                tbServerPC.Text = "opc.tcp://" & tbServerPC.Text
            End If

            temp_sarray_URL_Teile = tbServerPC.Text.Split(":".ToCharArray())
            'Die URL besteht aus 3 Teilen, nämlich opc.tcp, //192.168.1.100 und 4845
            'wenn der Port fehlt, entsprechend ergänzen.
            If temp_sarray_URL_Teile.Length < 3 Then
                'Kein Port angegeben, standard port 4845 an das Ende der Server URL anfügen
                tbServerPC.Text = tbServerPC.Text & ":4845"
            End If
        End If

        'Überprüfen ob die Server URL korrekt ist:
        If Not System.Uri.IsWellFormedUriString(tbServerPC.Text, System.UriKind.Absolute) Then
            ' Returning False keeps the dialog open with the completed text visible for
            ' correction.
            MessageBox.Show(My.Resources.Die_URL_des_OPC_UA_Servers_ist_fehlerhaft, My.Resources.Fehler, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        Return True
    End Function

End Class
