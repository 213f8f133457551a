<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VisMeldungen
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VisMeldungen))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.MeldungID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.MeldepufferID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Meldungstyp = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Gekommen = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Meldungstext = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Bemerkungen = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Visum = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.MeldungID, Me.MeldepufferID, Me.Meldungstyp, Me.Gekommen, Me.Meldungstext, Me.Bemerkungen, Me.Visum})
        resources.ApplyResources(Me.DataGridView1, "DataGridView1")
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        '
        'MeldungID
        '
        Me.MeldungID.DataPropertyName = "MeldungID"
        resources.ApplyResources(Me.MeldungID, "MeldungID")
        Me.MeldungID.Name = "MeldungID"
        Me.MeldungID.ReadOnly = True
        '
        'MeldepufferID
        '
        Me.MeldepufferID.DataPropertyName = "MeldepufferID"
        resources.ApplyResources(Me.MeldepufferID, "MeldepufferID")
        Me.MeldepufferID.Name = "MeldepufferID"
        Me.MeldepufferID.ReadOnly = True
        '
        'Meldungstyp
        '
        Me.Meldungstyp.DataPropertyName = "Meldungstyp"
        resources.ApplyResources(Me.Meldungstyp, "Meldungstyp")
        Me.Meldungstyp.Name = "Meldungstyp"
        Me.Meldungstyp.ReadOnly = True
        '
        'Gekommen
        '
        Me.Gekommen.DataPropertyName = "Gekommen"
        DataGridViewCellStyle4.Format = "G"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.Gekommen.DefaultCellStyle = DataGridViewCellStyle4
        resources.ApplyResources(Me.Gekommen, "Gekommen")
        Me.Gekommen.Name = "Gekommen"
        Me.Gekommen.ReadOnly = True
        '
        'Meldungstext
        '
        Me.Meldungstext.DataPropertyName = "Meldungstext"
        resources.ApplyResources(Me.Meldungstext, "Meldungstext")
        Me.Meldungstext.Name = "Meldungstext"
        Me.Meldungstext.ReadOnly = True
        '
        'Bemerkungen
        '
        Me.Bemerkungen.DataPropertyName = "Bemerkungen"
        resources.ApplyResources(Me.Bemerkungen, "Bemerkungen")
        Me.Bemerkungen.Name = "Bemerkungen"
        Me.Bemerkungen.ReadOnly = True
        '
        'Visum
        '
        Me.Visum.DataPropertyName = "Visum"
        resources.ApplyResources(Me.Visum, "Visum")
        Me.Visum.Name = "Visum"
        Me.Visum.ReadOnly = True
        '
        'VisMeldungen
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DataGridView1)
        Me.Name = "VisMeldungen"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents MeldungID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MeldepufferID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Meldungstyp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Gekommen As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Meldungstext As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Bemerkungen As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Visum As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
