''' <summary>
''' Lets the user edit the switch-on and switch-off conditions of a Trigger in a modal dialog. The
''' constructor stores _trigger.Clone() in m_trigger. Load fills both operator lists and then copies
''' the trigger's values into the controls. OK writes the controls back into m_trigger and closes
''' with DialogResult.OK. Cancel closes without touching m_trigger. Because m_trigger is public, its
''' values stay readable after the dialog closes.
''' </summary>
Public Class DialogTrigger

    ''' <summary>
    ''' Working trigger for this dialog; it receives the edited values only when OK is pressed.
    ''' </summary>
    Public m_trigger As Trigger

    ''' <summary>
    ''' Pairs a Vergleich value with its operator symbol; ToString returns the symbol, which is the
    ''' text the ComboBox displays.
    ''' </summary>
    Class EintragComboBox
        Private sName As String
        Private iID As Trigger.Vergleich
        Public Sub New()
            sName = ""
            ' Nothing assigns the default value of the Vergleich type.
            iID = Nothing
        End Sub
        Public Sub New(ByVal ID As Trigger.Vergleich, ByVal Name As String)
            Me.sName = Name
            Me.iID = ID
        End Sub

        Public Property Name() As String
            Get
                Return sName
            End Get
            Set(ByVal value As String)
                sName = value
            End Set
        End Property

        Public Property ItemData() As Trigger.Vergleich
            Get
                Return iID
            End Get
            Set(ByVal value As Trigger.Vergleich)
                iID = value
            End Set
        End Property
        Public Overrides Function ToString() As String
            Return sName
        End Function
    End Class

    Sub New(ByVal _trigger As Trigger)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_trigger = _trigger.Clone()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        m_trigger.EinAktiv = cbAktivEin.Checked
        ' Relies on Load having filled the list and set an index, so SelectedIndex is at least 0
        ' and the item can be cast back to EintragComboBox.
        m_trigger.EinVergleich = CType(cbOperationEin.Items(cbOperationEin.SelectedIndex), EintragComboBox).ItemData()
        ' TryParse uses the current culture, so "1,5" means 1.5 under German settings; unparsable
        ' text such as "abc" stores 0.0.
        If Not Single.TryParse(tbWertEin.Text, m_trigger.EinVergleichswert) Then
            m_trigger.EinVergleichswert = 0.0F
        End If
        ' Only whole numbers are accepted; text like "2.5" fails and stores 0.
        If Not Integer.TryParse(tbVorlauf.Text, m_trigger.EinVorlauf) Then
            m_trigger.EinVorlauf = 0
        End If

        m_trigger.AusAktiv = cbAktivAus.Checked
        m_trigger.AusVergleich = CType(cbOperationAus.Items(cbOperationAus.SelectedIndex), EintragComboBox).ItemData()
        If Not Single.TryParse(tbWertAus.Text, m_trigger.AusVergleichswert) Then
            m_trigger.AusVergleichswert = 0.0F
        End If
        If Not Integer.TryParse(tbNachlauf.Text, m_trigger.AusNachlauf) Then
            m_trigger.AusNachlauf = 0
        End If
        ' Setting DialogResult before Close makes ShowDialog return OK to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogTrigger_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both lists get the same six entries in the same order, and index 0 ("=") is preselected
        ' as the fallback.
        With cbOperationEin
            .Items.Add(New EintragComboBox(Trigger.Vergleich.Gleich, "="))
            .Items.Add(New EintragComboBox(Trigger.Vergleich.Kleiner, "<"))
            .Items.Add(New EintragComboBox(Trigger.Vergleich.KleinerGleich, "<="))
            .Items.Add(New EintragComboBox(Trigger.Vergleich.Groesser, ">"))
            .Items.Add(New EintragComboBox(Trigger.Vergleich.GroesserGleich, ">="))
            .Items.Add(New EintragComboBox(Trigger.Vergleich.Ungleich, "<>"))
            .SelectedIndex = 0
        End With
        With cbOperationAus
            .Items.Add(New EintragComboBox(Trigger.Vergleich.Gleich, "="))
            .Items.Add(New EintragComboBox(Trigger.Vergleich.Kleiner, "<"))
            .Items.Add(New EintragComboBox(Trigger.Vergleich.KleinerGleich, "<="))
            .Items.Add(New EintragComboBox(Trigger.Vergleich.Groesser, ">"))
            .Items.Add(New EintragComboBox(Trigger.Vergleich.GroesserGleich, ">="))
            .Items.Add(New EintragComboBox(Trigger.Vergleich.Ungleich, "<>"))
            .SelectedIndex = 0
        End With

        cbAktivEin.Checked = m_trigger.EinAktiv
        ' Selects the entry whose Vergleich equals the stored one; if none matches, "=" stays
        ' selected.
        For Each Eintrag As EintragComboBox In cbOperationEin.Items
            If Eintrag.ItemData() = m_trigger.EinVergleich Then
                cbOperationEin.SelectedItem = Eintrag
                Exit For
            End If
        Next
        ' CStr formats with the current culture, matching the culture TryParse uses in OK, so
        ' values round-trip unchanged.
        tbWertEin.Text = CStr(m_trigger.EinVergleichswert)
        tbVorlauf.Text = CStr(m_trigger.EinVorlauf)
        cbAktivAus.Checked = m_trigger.AusAktiv
        For Each Eintrag As EintragComboBox In cbOperationAus.Items
            If Eintrag.ItemData() = m_trigger.AusVergleich Then
                cbOperationAus.SelectedItem = Eintrag
                Exit For
            End If
        Next
        tbWertAus.Text = CStr(m_trigger.AusVergleichswert)
        tbNachlauf.Text = CStr(m_trigger.AusNachlauf)
    End Sub
End Class
