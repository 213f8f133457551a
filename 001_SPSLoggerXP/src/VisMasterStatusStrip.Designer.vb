Partial Class VisMasterStatusStrip
    Inherits System.Windows.Forms.StatusStrip

    Public WithEvents ButtonEinAus As System.Windows.Forms.Button
    Public WithEvents btLivebit As System.Windows.Forms.Button
    Public ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Public lbStatustext As System.Windows.Forms.ToolStripStatusLabel

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'VisMasterStatusStrip
        '
        Me.ResumeLayout(False)
    End Sub

End Class
