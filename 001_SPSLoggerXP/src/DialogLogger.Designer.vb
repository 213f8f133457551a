<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogLogger
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogLogger))
        Me.dgvLogs = New System.Windows.Forms.DataGridView()
        Me.colAktiv = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colAdresse = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFormat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colKommastelle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSymbol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBezeichnung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMinimum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMaximum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHoehe = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIntervall = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFarbe = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTrigger = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.btHinzufuegen = New System.Windows.Forms.Button()
        Me.btLoeschen = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        CType(Me.dgvLogs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvLogs
        '
        resources.ApplyResources(Me.dgvLogs, "dgvLogs")
        Me.dgvLogs.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvLogs.AllowUserToAddRows = False
        Me.dgvLogs.AllowUserToDeleteRows = False
        Me.dgvLogs.AutoGenerateColumns = False
        Me.dgvLogs.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colAktiv, Me.colAdresse, Me.colFormat, Me.colKommastelle, Me.colSymbol, Me.colBezeichnung, Me.colMinimum, Me.colMaximum, Me.colHoehe, Me.colIntervall, Me.colFarbe, Me.colTrigger})
        Me.dgvLogs.Name = "dgvLogs"
        Me.dgvLogs.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.colAktiv.DataPropertyName = "Aktiv"
        resources.ApplyResources(Me.colAktiv, "colAktiv")
        Me.colAdresse.DataPropertyName = "Adresse"
        resources.ApplyResources(Me.colAdresse, "colAdresse")
        Me.colFormat.DataPropertyName = "Format"
        resources.ApplyResources(Me.colFormat, "colFormat")
        Me.colKommastelle.DataPropertyName = "Kommastelle"
        resources.ApplyResources(Me.colKommastelle, "colKommastelle")
        Me.colSymbol.DataPropertyName = "Symbol"
        resources.ApplyResources(Me.colSymbol, "colSymbol")
        Me.colBezeichnung.DataPropertyName = "Bezeichnung"
        resources.ApplyResources(Me.colBezeichnung, "colBezeichnung")
        Me.colMinimum.DataPropertyName = "Minimum"
        resources.ApplyResources(Me.colMinimum, "colMinimum")
        Me.colMaximum.DataPropertyName = "Maximum"
        resources.ApplyResources(Me.colMaximum, "colMaximum")
        Me.colHoehe.DataPropertyName = "Hoehe"
        resources.ApplyResources(Me.colHoehe, "colHoehe")
        Me.colIntervall.DataPropertyName = "Intervall"
        resources.ApplyResources(Me.colIntervall, "colIntervall")
        Me.colFarbe.ReadOnly = True
        resources.ApplyResources(Me.colFarbe, "colFarbe")
        resources.ApplyResources(Me.colTrigger, "colTrigger")
        '
        'btHinzufuegen, btLoeschen, OK_Button, Cancel_Button
        '
        resources.ApplyResources(Me.btHinzufuegen, "btHinzufuegen")
        Me.btHinzufuegen.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.btHinzufuegen.Name = "btHinzufuegen"
        resources.ApplyResources(Me.btLoeschen, "btLoeschen")
        Me.btLoeschen.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.btLoeschen.Name = "btLoeschen"
        resources.ApplyResources(Me.OK_Button, "OK_Button")
        Me.OK_Button.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Name = "OK_Button"
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'DialogLogger
        '
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.dgvLogs)
        Me.Controls.Add(Me.btHinzufuegen)
        Me.Controls.Add(Me.btLoeschen)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Name = "DialogLogger"
        Me.ShowInTaskbar = False
        CType(Me.dgvLogs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents dgvLogs As System.Windows.Forms.DataGridView
    Friend WithEvents colAktiv As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colAdresse As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFormat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colKommastelle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSymbol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colBezeichnung As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMinimum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMaximum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colHoehe As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIntervall As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFarbe As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTrigger As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents btHinzufuegen As System.Windows.Forms.Button
    Friend WithEvents btLoeschen As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
