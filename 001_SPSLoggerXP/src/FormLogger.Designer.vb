<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLogger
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormLogger))
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btStopp = New System.Windows.Forms.Button()
        Me.btZoomMinus = New System.Windows.Forms.Button()
        Me.btZoomPlus = New System.Windows.Forms.Button()
        Me.btStart = New System.Windows.Forms.Button()
        Me.btEnde = New System.Windows.Forms.Button()
        Me.btVor = New System.Windows.Forms.Button()
        Me.btStartTrigger = New System.Windows.Forms.Button()
        Me.btZurueck = New System.Windows.Forms.Button()
        Me.btEchtzeit = New System.Windows.Forms.Button()
        Me.btAnfang = New System.Windows.Forms.Button()
        Me.cbZeitbereich = New System.Windows.Forms.ComboBox()
        Me.tbBereich = New System.Windows.Forms.NumericUpDown()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AllesLöschenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImHintergrundToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DebugAusgabeEinschaltenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.KopierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.InLogDateiSpeichernToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InZwischenablageKopierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.NeuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KonfigurationLadenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EinstellungenSpeichernToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EinstellungenSpeichernAlsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorRecentFileStart = New System.Windows.Forms.ToolStripSeparator()
        Me.RecentFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorRecentFileEnd = New System.Windows.Forms.ToolStripSeparator()
        Me.DatenImportierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DatenbankSpeichernToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DatenLöschenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.BeendenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OnlineToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OnlineVerbindenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AufzeichnenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AufzeichnenTriggerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EinstellungenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerbindungseinstellungenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EinstellungenServerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SpracheWaehlenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WebsiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OnlineHilfeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.UpdatesPruefenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.InfoSPSLoggerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisMaster = New SPSLoggerXP.VisMasterStatusStrip()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.tbBereich, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        resources.ApplyResources(Me.SplitContainer1.Panel1, "SplitContainer1.Panel1")
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer1.Panel2
        '
        resources.ApplyResources(Me.SplitContainer1.Panel2, "SplitContainer1.Panel2")
        Me.SplitContainer1.Panel2.Controls.Add(Me.ListView1)
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Controls.Add(Me.Chart1)
        Me.Panel2.Name = "Panel2"
        '
        'Chart1
        '
        resources.ApplyResources(Me.Chart1, "Chart1")
        ChartArea1.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea1)
        Me.Chart1.Name = "Chart1"
        Series1.ChartArea = "ChartArea1"
        Series1.Name = "Series1"
        Me.Chart1.Series.Add(Series1)
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.btStopp)
        Me.Panel1.Controls.Add(Me.btZoomMinus)
        Me.Panel1.Controls.Add(Me.btZoomPlus)
        Me.Panel1.Controls.Add(Me.btStart)
        Me.Panel1.Controls.Add(Me.btEnde)
        Me.Panel1.Controls.Add(Me.btVor)
        Me.Panel1.Controls.Add(Me.btStartTrigger)
        Me.Panel1.Controls.Add(Me.btZurueck)
        Me.Panel1.Controls.Add(Me.btEchtzeit)
        Me.Panel1.Controls.Add(Me.btAnfang)
        Me.Panel1.Controls.Add(Me.cbZeitbereich)
        Me.Panel1.Controls.Add(Me.tbBereich)
        Me.Panel1.Controls.Add(Me.Label14)
        Me.Panel1.Controls.Add(Me.Label13)
        Me.Panel1.Controls.Add(Me.DateTimePicker1)
        Me.Panel1.Name = "Panel1"
        '
        'btStopp
        '
        resources.ApplyResources(Me.btStopp, "btStopp")
        Me.btStopp.Name = "btStopp"
        Me.btStopp.UseVisualStyleBackColor = True
        '
        'btZoomMinus
        '
        resources.ApplyResources(Me.btZoomMinus, "btZoomMinus")
        Me.btZoomMinus.Name = "btZoomMinus"
        Me.btZoomMinus.UseVisualStyleBackColor = True
        '
        'btZoomPlus
        '
        resources.ApplyResources(Me.btZoomPlus, "btZoomPlus")
        Me.btZoomPlus.Name = "btZoomPlus"
        Me.btZoomPlus.UseVisualStyleBackColor = True
        '
        'btStart
        '
        resources.ApplyResources(Me.btStart, "btStart")
        Me.btStart.Name = "btStart"
        Me.btStart.UseVisualStyleBackColor = True
        '
        'btEnde
        '
        resources.ApplyResources(Me.btEnde, "btEnde")
        Me.btEnde.Name = "btEnde"
        Me.btEnde.UseVisualStyleBackColor = True
        '
        'btVor
        '
        resources.ApplyResources(Me.btVor, "btVor")
        Me.btVor.Name = "btVor"
        Me.btVor.UseVisualStyleBackColor = True
        '
        'btStartTrigger
        '
        resources.ApplyResources(Me.btStartTrigger, "btStartTrigger")
        Me.btStartTrigger.Name = "btStartTrigger"
        Me.btStartTrigger.UseVisualStyleBackColor = True
        '
        'btZurueck
        '
        resources.ApplyResources(Me.btZurueck, "btZurueck")
        Me.btZurueck.Name = "btZurueck"
        Me.btZurueck.UseVisualStyleBackColor = True
        '
        'btEchtzeit
        '
        resources.ApplyResources(Me.btEchtzeit, "btEchtzeit")
        Me.btEchtzeit.BackColor = System.Drawing.SystemColors.Control
        Me.btEchtzeit.Name = "btEchtzeit"
        Me.btEchtzeit.UseVisualStyleBackColor = False
        '
        'btAnfang
        '
        resources.ApplyResources(Me.btAnfang, "btAnfang")
        Me.btAnfang.Name = "btAnfang"
        Me.btAnfang.UseVisualStyleBackColor = True
        '
        'cbZeitbereich
        '
        resources.ApplyResources(Me.cbZeitbereich, "cbZeitbereich")
        Me.cbZeitbereich.FormattingEnabled = True
        Me.cbZeitbereich.Name = "cbZeitbereich"
        '
        'tbBereich
        '
        resources.ApplyResources(Me.tbBereich, "tbBereich")
        Me.tbBereich.Name = "tbBereich"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'DateTimePicker1
        '
        resources.ApplyResources(Me.DateTimePicker1, "DateTimePicker1")
        Me.DateTimePicker1.Name = "DateTimePicker1"
        '
        'ListView1
        '
        resources.ApplyResources(Me.ListView1, "ListView1")
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Name = "ListView1"
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'ColumnHeader2
        '
        resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
        '
        'ContextMenuStrip1
        '
        resources.ApplyResources(Me.ContextMenuStrip1, "ContextMenuStrip1")
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AllesLöschenToolStripMenuItem, Me.ImHintergrundToolStripMenuItem, Me.DebugAusgabeEinschaltenToolStripMenuItem, Me.ToolStripSeparator4, Me.KopierenToolStripMenuItem, Me.ToolStripSeparator5, Me.InLogDateiSpeichernToolStripMenuItem, Me.InZwischenablageKopierenToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        '
        'AllesLöschenToolStripMenuItem
        '
        resources.ApplyResources(Me.AllesLöschenToolStripMenuItem, "AllesLöschenToolStripMenuItem")
        Me.AllesLöschenToolStripMenuItem.Name = "AllesLöschenToolStripMenuItem"
        '
        'ImHintergrundToolStripMenuItem
        '
        resources.ApplyResources(Me.ImHintergrundToolStripMenuItem, "ImHintergrundToolStripMenuItem")
        Me.ImHintergrundToolStripMenuItem.Name = "ImHintergrundToolStripMenuItem"
        '
        'DebugAusgabeEinschaltenToolStripMenuItem
        '
        resources.ApplyResources(Me.DebugAusgabeEinschaltenToolStripMenuItem, "DebugAusgabeEinschaltenToolStripMenuItem")
        Me.DebugAusgabeEinschaltenToolStripMenuItem.Name = "DebugAusgabeEinschaltenToolStripMenuItem"
        '
        'ToolStripSeparator4
        '
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        '
        'KopierenToolStripMenuItem
        '
        resources.ApplyResources(Me.KopierenToolStripMenuItem, "KopierenToolStripMenuItem")
        Me.KopierenToolStripMenuItem.Name = "KopierenToolStripMenuItem"
        '
        'ToolStripSeparator5
        '
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        '
        'InLogDateiSpeichernToolStripMenuItem
        '
        resources.ApplyResources(Me.InLogDateiSpeichernToolStripMenuItem, "InLogDateiSpeichernToolStripMenuItem")
        Me.InLogDateiSpeichernToolStripMenuItem.Name = "InLogDateiSpeichernToolStripMenuItem"
        '
        'InZwischenablageKopierenToolStripMenuItem
        '
        resources.ApplyResources(Me.InZwischenablageKopierenToolStripMenuItem, "InZwischenablageKopierenToolStripMenuItem")
        Me.InZwischenablageKopierenToolStripMenuItem.Name = "InZwischenablageKopierenToolStripMenuItem"
        '
        'MenuStrip1
        '
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.OnlineToolStripMenuItem1, Me.EditToolStripMenuItem, Me.EinstellungenToolStripMenuItem, Me.InfoToolStripMenuItem})
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'ToolStripMenuItem1
        '
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator1, Me.NeuToolStripMenuItem, Me.KonfigurationLadenToolStripMenuItem, Me.EinstellungenSpeichernToolStripMenuItem, Me.EinstellungenSpeichernAlsToolStripMenuItem, Me.ToolStripSeparatorRecentFileStart, Me.RecentFileToolStripMenuItem, Me.ToolStripSeparatorRecentFileEnd, Me.DatenImportierenToolStripMenuItem, Me.DatenbankSpeichernToolStripMenuItem, Me.DatenLöschenToolStripMenuItem, Me.ToolStripSeparator3, Me.BeendenToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        '
        'ToolStripSeparator1
        '
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'NeuToolStripMenuItem
        '
        resources.ApplyResources(Me.NeuToolStripMenuItem, "NeuToolStripMenuItem")
        Me.NeuToolStripMenuItem.Name = "NeuToolStripMenuItem"
        '
        'KonfigurationLadenToolStripMenuItem
        '
        resources.ApplyResources(Me.KonfigurationLadenToolStripMenuItem, "KonfigurationLadenToolStripMenuItem")
        Me.KonfigurationLadenToolStripMenuItem.Name = "KonfigurationLadenToolStripMenuItem"
        '
        'EinstellungenSpeichernToolStripMenuItem
        '
        resources.ApplyResources(Me.EinstellungenSpeichernToolStripMenuItem, "EinstellungenSpeichernToolStripMenuItem")
        Me.EinstellungenSpeichernToolStripMenuItem.Name = "EinstellungenSpeichernToolStripMenuItem"
        '
        'EinstellungenSpeichernAlsToolStripMenuItem
        '
        resources.ApplyResources(Me.EinstellungenSpeichernAlsToolStripMenuItem, "EinstellungenSpeichernAlsToolStripMenuItem")
        Me.EinstellungenSpeichernAlsToolStripMenuItem.Name = "EinstellungenSpeichernAlsToolStripMenuItem"
        '
        'ToolStripSeparatorRecentFileStart
        '
        resources.ApplyResources(Me.ToolStripSeparatorRecentFileStart, "ToolStripSeparatorRecentFileStart")
        Me.ToolStripSeparatorRecentFileStart.Name = "ToolStripSeparatorRecentFileStart"
        '
        'RecentFileToolStripMenuItem
        '
        resources.ApplyResources(Me.RecentFileToolStripMenuItem, "RecentFileToolStripMenuItem")
        Me.RecentFileToolStripMenuItem.Name = "RecentFileToolStripMenuItem"
        '
        'ToolStripSeparatorRecentFileEnd
        '
        resources.ApplyResources(Me.ToolStripSeparatorRecentFileEnd, "ToolStripSeparatorRecentFileEnd")
        Me.ToolStripSeparatorRecentFileEnd.Name = "ToolStripSeparatorRecentFileEnd"
        '
        'DatenImportierenToolStripMenuItem
        '
        resources.ApplyResources(Me.DatenImportierenToolStripMenuItem, "DatenImportierenToolStripMenuItem")
        Me.DatenImportierenToolStripMenuItem.Name = "DatenImportierenToolStripMenuItem"
        '
        'DatenbankSpeichernToolStripMenuItem
        '
        resources.ApplyResources(Me.DatenbankSpeichernToolStripMenuItem, "DatenbankSpeichernToolStripMenuItem")
        Me.DatenbankSpeichernToolStripMenuItem.Name = "DatenbankSpeichernToolStripMenuItem"
        '
        'DatenLöschenToolStripMenuItem
        '
        resources.ApplyResources(Me.DatenLöschenToolStripMenuItem, "DatenLöschenToolStripMenuItem")
        Me.DatenLöschenToolStripMenuItem.Name = "DatenLöschenToolStripMenuItem"
        '
        'ToolStripSeparator3
        '
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'BeendenToolStripMenuItem
        '
        resources.ApplyResources(Me.BeendenToolStripMenuItem, "BeendenToolStripMenuItem")
        Me.BeendenToolStripMenuItem.Name = "BeendenToolStripMenuItem"
        '
        'OnlineToolStripMenuItem1
        '
        resources.ApplyResources(Me.OnlineToolStripMenuItem1, "OnlineToolStripMenuItem1")
        Me.OnlineToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OnlineVerbindenToolStripMenuItem, Me.AufzeichnenToolStripMenuItem, Me.AufzeichnenTriggerToolStripMenuItem})
        Me.OnlineToolStripMenuItem1.Name = "OnlineToolStripMenuItem1"
        '
        'OnlineVerbindenToolStripMenuItem
        '
        resources.ApplyResources(Me.OnlineVerbindenToolStripMenuItem, "OnlineVerbindenToolStripMenuItem")
        Me.OnlineVerbindenToolStripMenuItem.Name = "OnlineVerbindenToolStripMenuItem"
        '
        'AufzeichnenToolStripMenuItem
        '
        resources.ApplyResources(Me.AufzeichnenToolStripMenuItem, "AufzeichnenToolStripMenuItem")
        Me.AufzeichnenToolStripMenuItem.Name = "AufzeichnenToolStripMenuItem"
        '
        'AufzeichnenTriggerToolStripMenuItem
        '
        resources.ApplyResources(Me.AufzeichnenTriggerToolStripMenuItem, "AufzeichnenTriggerToolStripMenuItem")
        Me.AufzeichnenTriggerToolStripMenuItem.Name = "AufzeichnenTriggerToolStripMenuItem"
        '
        'EditToolStripMenuItem
        '
        resources.ApplyResources(Me.EditToolStripMenuItem, "EditToolStripMenuItem")
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        '
        'EinstellungenToolStripMenuItem
        '
        resources.ApplyResources(Me.EinstellungenToolStripMenuItem, "EinstellungenToolStripMenuItem")
        Me.EinstellungenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VerbindungseinstellungenToolStripMenuItem, Me.EinstellungenServerToolStripMenuItem, Me.ToolStripSeparator2, Me.SpracheWaehlenToolStripMenuItem})
        Me.EinstellungenToolStripMenuItem.Name = "EinstellungenToolStripMenuItem"
        '
        'VerbindungseinstellungenToolStripMenuItem
        '
        resources.ApplyResources(Me.VerbindungseinstellungenToolStripMenuItem, "VerbindungseinstellungenToolStripMenuItem")
        Me.VerbindungseinstellungenToolStripMenuItem.Name = "VerbindungseinstellungenToolStripMenuItem"
        '
        'EinstellungenServerToolStripMenuItem
        '
        resources.ApplyResources(Me.EinstellungenServerToolStripMenuItem, "EinstellungenServerToolStripMenuItem")
        Me.EinstellungenServerToolStripMenuItem.Name = "EinstellungenServerToolStripMenuItem"
        '
        'ToolStripSeparator2
        '
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'SpracheWaehlenToolStripMenuItem
        '
        resources.ApplyResources(Me.SpracheWaehlenToolStripMenuItem, "SpracheWaehlenToolStripMenuItem")
        Me.SpracheWaehlenToolStripMenuItem.Name = "SpracheWaehlenToolStripMenuItem"
        '
        'InfoToolStripMenuItem
        '
        resources.ApplyResources(Me.InfoToolStripMenuItem, "InfoToolStripMenuItem")
        Me.InfoToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WebsiteToolStripMenuItem, Me.OnlineHilfeToolStripMenuItem, Me.ToolStripSeparator7, Me.UpdatesPruefenToolStripMenuItem, Me.ToolStripSeparator6, Me.InfoSPSLoggerToolStripMenuItem})
        Me.InfoToolStripMenuItem.Name = "InfoToolStripMenuItem"
        '
        'WebsiteToolStripMenuItem
        '
        resources.ApplyResources(Me.WebsiteToolStripMenuItem, "WebsiteToolStripMenuItem")
        Me.WebsiteToolStripMenuItem.Name = "WebsiteToolStripMenuItem"
        '
        'OnlineHilfeToolStripMenuItem
        '
        resources.ApplyResources(Me.OnlineHilfeToolStripMenuItem, "OnlineHilfeToolStripMenuItem")
        Me.OnlineHilfeToolStripMenuItem.Name = "OnlineHilfeToolStripMenuItem"
        '
        'ToolStripSeparator7
        '
        resources.ApplyResources(Me.ToolStripSeparator7, "ToolStripSeparator7")
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        '
        'UpdatesPruefenToolStripMenuItem
        '
        resources.ApplyResources(Me.UpdatesPruefenToolStripMenuItem, "UpdatesPruefenToolStripMenuItem")
        Me.UpdatesPruefenToolStripMenuItem.Name = "UpdatesPruefenToolStripMenuItem"
        '
        'ToolStripSeparator6
        '
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        '
        'InfoSPSLoggerToolStripMenuItem
        '
        resources.ApplyResources(Me.InfoSPSLoggerToolStripMenuItem, "InfoSPSLoggerToolStripMenuItem")
        Me.InfoSPSLoggerToolStripMenuItem.Name = "InfoSPSLoggerToolStripMenuItem"
        '
        'VisMaster
        '
        resources.ApplyResources(Me.VisMaster, "VisMaster")
        Me.VisMaster.Name = "VisMaster"
        '
        'FormLogger
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.VisMaster)
        Me.Name = "FormLogger"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.tbBereich, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btZoomMinus As System.Windows.Forms.Button
    Friend WithEvents btZoomPlus As System.Windows.Forms.Button
    Friend WithEvents btStart As System.Windows.Forms.Button
    Friend WithEvents btEnde As System.Windows.Forms.Button
    Friend WithEvents btVor As System.Windows.Forms.Button
    Friend WithEvents btStartTrigger As System.Windows.Forms.Button
    Friend WithEvents btZurueck As System.Windows.Forms.Button
    Friend WithEvents btEchtzeit As System.Windows.Forms.Button
    Friend WithEvents btAnfang As System.Windows.Forms.Button
    Friend WithEvents cbZeitbereich As System.Windows.Forms.ComboBox
    Friend WithEvents tbBereich As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents KonfigurationLadenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EinstellungenSpeichernToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EinstellungenSpeichernAlsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorRecentFileStart As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RecentFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorRecentFileEnd As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BeendenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VisMaster As VisMasterStatusStrip
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AllesLöschenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImHintergrundToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DebugAusgabeEinschaltenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents KopierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InLogDateiSpeichernToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InZwischenablageKopierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents OnlineToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OnlineVerbindenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AufzeichnenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NeuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DatenbankSpeichernToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DatenImportierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DatenLöschenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btStopp As System.Windows.Forms.Button
    Friend WithEvents AufzeichnenTriggerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdatesPruefenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OnlineHilfeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InfoSPSLoggerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WebsiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EinstellungenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerbindungseinstellungenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EinstellungenServerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpracheWaehlenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator

End Class
