<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogEinstellungenSPS
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogEinstellungenSPS))
        Me.ComboBoxProtokoll = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxIpAdress = New System.Windows.Forms.TextBox()
        Me.TextBoxPort = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBoxCPURack = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxCpuSlot = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBoxTimeout = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBoxIntervall = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBoxMpiSPS = New System.Windows.Forms.TextBox()
        Me.ComboBoxMpiSpeed = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBoxMpiPC = New System.Windows.Forms.TextBox()
        Me.bCancel = New System.Windows.Forms.Button()
        Me.bOK = New System.Windows.Forms.Button()
        Me.cbLivebit = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.tbLivebit = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cbReconnect = New System.Windows.Forms.CheckBox()
        Me.btAssistent = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ListViewOutput = New System.Windows.Forms.ListView()
        Me.btPruefen = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComboBoxProtokoll
        '
        resources.ApplyResources(Me.ComboBoxProtokoll, "ComboBoxProtokoll")
        Me.ComboBoxProtokoll.FormattingEnabled = True
        Me.ComboBoxProtokoll.Name = "ComboBoxProtokoll"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'TextBoxIpAdress
        '
        resources.ApplyResources(Me.TextBoxIpAdress, "TextBoxIpAdress")
        Me.TextBoxIpAdress.Name = "TextBoxIpAdress"
        '
        'TextBoxPort
        '
        resources.ApplyResources(Me.TextBoxPort, "TextBoxPort")
        Me.TextBoxPort.Name = "TextBoxPort"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'TextBoxCPURack
        '
        resources.ApplyResources(Me.TextBoxCPURack, "TextBoxCPURack")
        Me.TextBoxCPURack.Name = "TextBoxCPURack"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'TextBoxCpuSlot
        '
        resources.ApplyResources(Me.TextBoxCpuSlot, "TextBoxCpuSlot")
        Me.TextBoxCpuSlot.Name = "TextBoxCpuSlot"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'TextBoxTimeout
        '
        resources.ApplyResources(Me.TextBoxTimeout, "TextBoxTimeout")
        Me.TextBoxTimeout.Name = "TextBoxTimeout"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'TextBoxIntervall
        '
        resources.ApplyResources(Me.TextBoxIntervall, "TextBoxIntervall")
        Me.TextBoxIntervall.Name = "TextBoxIntervall"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.TextBoxMpiSPS)
        Me.GroupBox1.Controls.Add(Me.ComboBoxMpiSpeed)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.TextBoxMpiPC)
        Me.GroupBox1.Controls.Add(Me.TextBoxTimeout)
        Me.GroupBox1.Controls.Add(Me.ComboBoxProtokoll)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.TextBoxIntervall)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.TextBoxIpAdress)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TextBoxCPURack)
        Me.GroupBox1.Controls.Add(Me.TextBoxCpuSlot)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TextBoxPort)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'TextBoxMpiSPS
        '
        resources.ApplyResources(Me.TextBoxMpiSPS, "TextBoxMpiSPS")
        Me.TextBoxMpiSPS.Name = "TextBoxMpiSPS"
        '
        'ComboBoxMpiSpeed
        '
        resources.ApplyResources(Me.ComboBoxMpiSpeed, "ComboBoxMpiSpeed")
        Me.ComboBoxMpiSpeed.FormattingEnabled = True
        Me.ComboBoxMpiSpeed.Name = "ComboBoxMpiSpeed"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'TextBoxMpiPC
        '
        resources.ApplyResources(Me.TextBoxMpiPC, "TextBoxMpiPC")
        Me.TextBoxMpiPC.Name = "TextBoxMpiPC"
        '
        'bCancel
        '
        resources.ApplyResources(Me.bCancel, "bCancel")
        Me.bCancel.Name = "bCancel"
        Me.bCancel.UseVisualStyleBackColor = True
        '
        'bOK
        '
        resources.ApplyResources(Me.bOK, "bOK")
        Me.bOK.Name = "bOK"
        Me.bOK.UseVisualStyleBackColor = True
        '
        'cbLivebit
        '
        resources.ApplyResources(Me.cbLivebit, "cbLivebit")
        Me.cbLivebit.Name = "cbLivebit"
        Me.cbLivebit.UseVisualStyleBackColor = True
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'tbLivebit
        '
        resources.ApplyResources(Me.tbLivebit, "tbLivebit")
        Me.tbLivebit.Name = "tbLivebit"
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.cbReconnect)
        Me.GroupBox2.Controls.Add(Me.cbLivebit)
        Me.GroupBox2.Controls.Add(Me.tbLivebit)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'cbReconnect
        '
        resources.ApplyResources(Me.cbReconnect, "cbReconnect")
        Me.cbReconnect.Name = "cbReconnect"
        Me.cbReconnect.UseVisualStyleBackColor = True
        '
        'btAssistent
        '
        resources.ApplyResources(Me.btAssistent, "btAssistent")
        Me.btAssistent.Name = "btAssistent"
        Me.btAssistent.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.ListViewOutput)
        Me.GroupBox3.Controls.Add(Me.btPruefen)
        Me.GroupBox3.Controls.Add(Me.btAssistent)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'ListViewOutput
        '
        resources.ApplyResources(Me.ListViewOutput, "ListViewOutput")
        Me.ListViewOutput.Name = "ListViewOutput"
        Me.ListViewOutput.UseCompatibleStateImageBehavior = False
        Me.ListViewOutput.View = System.Windows.Forms.View.Details
        '
        'btPruefen
        '
        resources.ApplyResources(Me.btPruefen, "btPruefen")
        Me.btPruefen.Name = "btPruefen"
        Me.btPruefen.UseVisualStyleBackColor = True
        '
        'DialogEinstellungenSPS
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.bCancel)
        Me.Controls.Add(Me.bOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogEinstellungenSPS"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ComboBoxProtokoll As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxIpAdress As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPort As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCPURack As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCpuSlot As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBoxTimeout As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBoxIntervall As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents bCancel As System.Windows.Forms.Button
    Friend WithEvents bOK As System.Windows.Forms.Button
    Friend WithEvents ComboBoxMpiSpeed As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBoxMpiPC As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBoxMpiSPS As System.Windows.Forms.TextBox
    Friend WithEvents cbLivebit As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents tbLivebit As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbReconnect As System.Windows.Forms.CheckBox
    Friend WithEvents btAssistent As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btPruefen As System.Windows.Forms.Button
    Friend WithEvents ListViewOutput As System.Windows.Forms.ListView
End Class
