''' <summary>
''' Settings of the TCP value server: on/off and port, written into the configuration on OK.
''' </summary>
Public Class DialogServer

    ''' <summary>
    ''' The caller's object itself: OK writes into it directly, and Cancel leaves it as it was.
    ''' </summary>
    Private m_parameter As EinstellungParameter

    Public Sub New(ByVal parameter As EinstellungParameter)
        InitializeComponent()
        m_parameter = parameter
        cbServerEnable.Checked = m_parameter.ServerEnable
        ' NumericUpDown throws ArgumentOutOfRangeException when the stored port lies outside the
        ' box's Minimum and Maximum.
        nudPort.Value = m_parameter.ServerPort
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        m_parameter.ServerEnable = cbServerEnable.Checked
        ' Value is a Decimal, hence CInt.
        m_parameter.ServerPort = CInt(nudPort.Value)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
