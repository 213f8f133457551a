' Represents one logged signal row: it holds a PLC/OPC value through a VisValue, draws it as a
' step-line series in its own ChartArea stacked vertically inside a shared Chart, and stores value
' changes as rows of the T_Logger table through the ModelSPSCon1 context. Settings come from a
' constructor, Clone or DeserializeXML. Create then builds the area, two annotations and the
' series, and AddOPCItem or AddSPSItem attaches the value to a reading group. After that, every
' change event from m_adresse writes a database row and appends a chart point, while Update
' scrolls the X axis and trims or merges points, and LoadFromDB refills the series for a time
' window. BeginTrigger and EndTrigger bracket a trigger mode in which StartTrigger and
' StoppTrigger write boundary rows and value changes prune old rows. Update, LoadFromDB, the
' cursor methods and Dispose use the area and series, so Create must run first.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Xml.Linq
Imports System.Xml.XPath
Imports System.Threading

''' <summary>wird von der Klasse "Auftrag" benutzt</summary>
Public Class Logzeile
    Implements IDisposable
    Implements ICloneable

    ''' <summary>
    ''' WithEvents, so a resize of the shared chart re-runs the layout of this row; assigned in
    ''' Create.
    ''' </summary>
    Private WithEvents m_chart As Chart
    Private m_ID As Integer
    Private m_aktiv As Boolean
    ''' <summary>
    ''' WithEvents: its ValueSingleChange event drives OnValueSingleChange. It also carries the
    ''' address, data format and decimal places exposed by the properties below.
    ''' </summary>
    Private WithEvents m_adresse As New VisValue
    Private m_symbol As String
    Private m_bezeichnung As String
    ''' <summary>
    ''' Minimum is signed but Maximum is unsigned; Create resets the pair to 0..1 whenever Minimum
    ''' is not below Maximum.
    ''' </summary>
    Private m_minimum As Integer = 0
    Private m_maximum As UInteger = 1
    Private m_color As System.Drawing.Color = Drawing.Color.Blue
    ''' <summary>
    ''' Layout in pixels: YPos is the row's top offset in the chart, YHeight its height, BezWidth
    ''' the left label column; GroesseEinstellen turns them into chart percentages.
    ''' </summary>
    Private m_YPos As Integer
    Private m_YHeight As Integer
    ''' <summary>
    ''' 0 means the Y interval is computed in Create; any other value is used as given.
    ''' </summary>
    Private m_YIntervall As Integer
    Private m_BezWidth As Integer
    ''' <summary>
    ''' True only for the row that shows the time labels of the X axis (the last row, passed to
    ''' Create).
    ''' </summary>
    Private m_XBeschriftung As Boolean
    Private m_Area As ChartArea
    Private m_Serie1 As Series
    Private m_annYValue As TextAnnotation
    Private m_annYText As TextAnnotation
    Private m_Trigger As Trigger
    ''' <summary>
    ''' Counts CheckOnlineValue calls since the last stored row; reset by every value change and by
    ''' ValueInDB.
    ''' </summary>
    Private m_nOnlineCount As Integer
    ''' <summary>
    ''' False after AddOPCItem/AddSPSItem until the first value change arrives; Update appends live
    ''' points only while it is True.
    ''' </summary>
    Private m_bAufzeichnungLaueft As Boolean
    ''' <summary>
    ''' Trigger mode is armed (BeginTrigger to EndTrigger); m_bTriggerAktiv marks a running
    ''' triggered section between StartTrigger and StoppTrigger.
    ''' </summary>
    Private m_bTriggerAngewaehlt As Boolean
    Private m_bTriggerAktiv As Boolean
    Private m_bTriggerWerteLoeschen As Boolean
    ''' <summary>
    ''' Pre-run seconds and the start of the current pruning window used by OnValueSingleChange
    ''' while the trigger is armed but not running.
    ''' </summary>
    Private m_nTriggerVorlaufsek As Integer
    Private m_dateTriggerBegin As DateTime
    Private WithEvents m_timerTriggerEnd As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Re-raised at the end of OnValueSingleChange, after the row is stored and the point is
    ''' appended.
    ''' </summary>
    Event ValueSingleChange(ByVal Sender As Object, ByVal e As ValueSingleChangeEvent)

    Public Property Aktiv As Boolean
        Get
            Return m_aktiv
        End Get
        Set(value As Boolean)
            m_aktiv = value
        End Set
    End Property
    ''' <summary>SPS Adresse auf die Verbunden werden soll.</summary>
    Public Property Adresse As String
        Get
            Return m_adresse.OPC_Adresse
        End Get
        Set(ByVal value As String)
            m_adresse.OPC_Adresse = value
        End Set
    End Property
    ''' <summary>
    '''Ayp.####,String,Byte,Short,Int16,Int32,Int64,Single,Double
    ''' </summary>
    Public Property Format() As VerbindungAllgemein.DataValueV.Format
        Get
            Return m_adresse.OPC_Format
        End Get
        Set(ByVal newValue As VerbindungAllgemein.DataValueV.Format)
            m_adresse.OPC_Format = newValue
        End Set
    End Property
    ''' <returns>Integer</returns>
    Public Property Kommastelle() As Integer
        Get
            Return m_adresse.OPC_Kommastelle
        End Get
        Set(newValue As Integer)
            ' Negative decimal counts are clamped to 0 before reaching the value object.
            If newValue < 0 Then
                newValue = 0
            End If
            m_adresse.OPC_Kommastelle = newValue
        End Set
    End Property
    ''' <value>System.String</value>
    ''' <returns>System.String</returns>
    Public Property Symbol As String
        Get
            Return m_symbol
        End Get
        Set(ByVal value As String)
            m_symbol = value
            ' Tabs and line breaks become spaces, so the text stays on one line in the annotation
            ' and in the serialized XML. Nothing is left as Nothing.
            If m_symbol IsNot Nothing Then
                m_symbol = m_symbol.Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ").Trim()
            End If
        End Set
    End Property
    ''' <value>System.String</value>
    ''' <returns>System.String</returns>
    Public Property Bezeichnung() As String
        Get
            Return m_bezeichnung
        End Get
        Set(ByVal value As String)
            m_bezeichnung = value
            If m_bezeichnung IsNot Nothing Then
                m_bezeichnung = m_bezeichnung.Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ").Trim()
            End If
        End Set
    End Property
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property Minimum() As Integer
        Get
            Return m_minimum
        End Get
        Set(ByVal newValue As Integer)
            m_minimum = newValue
        End Set
    End Property
    ''' <value> New value for Maximum </value>
    ''' <returns> Current value for Maximum </returns>
    Public Property Maximum() As UInteger
        Get
            Return m_maximum
        End Get
        Set(ByVal newValue As UInteger)
            m_maximum = newValue
        End Set
    End Property
    ''' <value>System.Drawing.Color</value>
    ''' <returns>System.Drawing.Color</returns>
    Public Property Farbe() As System.Drawing.Color
        Get
            Return m_color
        End Get
        Set(ByVal newValue As System.Drawing.Color)
            m_color = newValue
        End Set
    End Property
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property Hoehe() As Integer
        Get
            Return m_YHeight
        End Get
        Set(ByVal newValue As Integer)
            ' Row height in pixels; Create derives the inner plot height and the auto interval
            ' from it.
            m_YHeight = newValue
        End Set
    End Property
    ''' <summary>Intervall der Achse. Wenn 0, dann wird automatisch errechnet.</summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property Intervall() As Integer
        Get
            Return m_YIntervall
        End Get
        Set(ByVal newValue As Integer)
            m_YIntervall = newValue
        End Set
    End Property

    Public Property Trigger As Trigger
        Get
            Return m_Trigger
        End Get
        Set(value As Trigger)
            m_Trigger = value
        End Set
    End Property
    ''' <summary>
    ''' gibt einen eindeutigen Index für das Logzeile Software Element wieder
    ''' </summary>
    ''' <returns>Integer</returns>
    Function GetID() As Integer
        Return m_ID
    End Function
    ''' <summary>Legt den Identifikationsindex fest</summary>
    ''' <param name="_ID">Integer</param>
    Sub SetID(ByVal _ID As Integer)
        m_ID = _ID
    End Sub
    Function GetArea() As ChartArea
        Return m_Area
    End Function
    ''' <summary>
    ''' Used by Clone. Format is set to Single here, while the ID constructors leave the VisValue
    ''' default format. BezWidth stays 0 until Create sets it to 100.
    ''' </summary>
    Sub New()
        m_adresse.OPC_Format = VerbindungAllgemein.DataValueV.Format.Single
        m_aktiv = True
        m_YHeight = 30
        m_Trigger = New Trigger
    End Sub
    Sub New(ByVal _ID As Integer)
        m_ID = _ID
        m_XBeschriftung = False
        m_YHeight = 30
        m_BezWidth = 100
        m_minimum = 0
        m_maximum = 1
        m_aktiv = True
        m_YIntervall = 0
        m_Trigger = New Trigger
    End Sub
    ''' <summary>
    ''' Only the address, texts and layout are set; the format keeps the VisValue default, and
    ''' Symbol/Bezeichnung are stored without the line-break cleanup of their setters.
    ''' </summary>
    Sub New(ByVal _ID As Integer, ByVal _adresse As String, ByVal _symbol As String, ByVal _bezeichnung As String, ByVal _YPos As Integer, _
            Optional ByVal _XBeschriftung As Boolean = False, Optional ByVal _YHeight As Integer = 30 _
          , Optional ByVal _BezWidth As Integer = 100, Optional ByVal _Minimum As Integer = 0, Optional ByVal _Maximum As UInteger = 1)
        m_ID = _ID
        m_adresse.OPC_Adresse = _adresse
        m_symbol = _symbol
        m_bezeichnung = _bezeichnung
        m_YPos = _YPos
        m_XBeschriftung = _XBeschriftung
        m_YHeight = _YHeight
        m_BezWidth = _BezWidth
        m_minimum = _Minimum
        m_maximum = _Maximum
        m_aktiv = True
        m_YIntervall = 0
        m_Trigger = New Trigger
    End Sub


    ''' <summary>
    ''' Copies the configuration through the public properties, so texts pass through their setter
    ''' cleanup again; the trigger is copied through its own Clone. Chart objects, YPos and runtime
    ''' state (recording flag, counters, trigger state) are not copied, so the clone needs its own
    ''' Create.
    ''' </summary>
    Function Clone() As Object Implements System.ICloneable.Clone
        Dim y As New Logzeile
        y.SetID(Me.GetID())
        y.Adresse = Me.Adresse
        y.Symbol = Me.Symbol
        y.Bezeichnung = Me.Bezeichnung
        y.Minimum = Me.Minimum
        y.Maximum = Me.Maximum
        y.Hoehe = Me.Hoehe
        y.Farbe = Me.Farbe
        y.Format = Me.Format
        y.Intervall = Me.Intervall
        y.Kommastelle = Me.Kommastelle
        y.Aktiv = Me.Aktiv

        y.Trigger = CType(Me.Trigger.Clone, Trigger)

        Return y
    End Function


    ''' <summary>
    ''' Disposes the series and area built in Create; the annotations are left in the chart's
    ''' collection.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            m_Serie1.Dispose()
            m_Area.Dispose()
        End If
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Overrides Function ToString() As String
        Return "ID: " & m_ID & " " & m_adresse.OPC_Adresse & " " & m_symbol & " " & m_bezeichnung
    End Function
    ''' <summary>
    ''' Stores the chart and position, builds the row and returns where the next row starts: YPos 0
    ''' with a height of 30 gives 40, which leaves a 10 pixel gap.
    ''' </summary>
    Function Create(ByVal _chart As Chart, ByVal _YPos As Integer, ByVal _last As Boolean) As Integer
        m_chart = _chart
        m_XBeschriftung = _last
        m_BezWidth = 100
        m_YPos = _YPos
        Create()
        ' return the YPosition for the next fetch element
        Create = m_YPos + m_YHeight + 10
    End Function


    Private Sub Create()
        ' Guarantees a non-empty axis range, e.g. Minimum 5 and Maximum 5 become 0 and 1.
        If m_minimum >= m_maximum Then
            m_minimum = 0
            m_maximum = 1
        End If

        ' Area and series names are built from the ID, so two rows in the same chart need
        ' different IDs; the chart collections require unique names.
        Dim h As New ChartArea("bezWert" & m_ID)
        m_Area = h
        m_chart.ChartAreas.Add(m_Area)

        With h
            With .AxisX
                .LabelStyle.Format = "HH:mm:ss"
                .LabelStyle.Enabled = m_XBeschriftung
                .LabelStyle.IsEndLabelVisible = False
            End With
            With .AxisY
                .IsLabelAutoFit = False
                .Minimum = m_minimum
                .Maximum = m_maximum
                .TextOrientation = TextOrientation.Horizontal
                If m_YIntervall = 0 Then
                    ' After the reset above, Maximum is always greater than Minimum, so the else
                    ' branch is reached only with a negative Minimum.
                    If m_minimum >= 0 And Me.Maximum > 0 Then
                        ' With a non-negative range the interval spans the whole axis, so only the
                        ' Minimum and Maximum ticks appear, e.g. 0..100 gives interval 100.
                        .Interval = m_maximum - m_minimum
                    Else
                        .Crossing = 0
                        ' For a negative Minimum the axis crosses at 0 and the interval is the
                        ' distance from 0 to Minimum. It is kept only if one such step is at least
                        ' 20 pixels: Minimum -50, Maximum 100, height 60 gives 60 / (100 / 50) =
                        ' 30, so interval 50. With height 30 the step is 15 pixels, so the full
                        ' span 150 is used.
                        Dim tmpIntervall = Math.Abs(0 - m_minimum)
                        If (tmpIntervall > 0) AndAlso ((Me.Hoehe / (Me.Maximum / tmpIntervall)) >= 20) Then
                            .Interval = tmpIntervall
                        Else
                            .Interval = m_maximum - m_minimum
                        End If
                    End If
                Else
                    .Interval = m_YIntervall
                End If
            End With 'Y-Achse
            With .Position
                .Auto = False
            End With
            With .InnerPlotPosition
                .X = 5
                .Y = 0
                .Width = 90
                ' Leaves about 15 pixels of the row for labels: height 30 gives 100 / 30 * 15 = 50
                ' percent. The clamp keeps the value in 1..100 for very small or very large
                ' heights.
                Dim height As Single = 100 / m_YHeight * (m_YHeight - 15)
                If height > 100 Then
                    height = 100
                ElseIf height < 1 Then
                    height = 1
                End If
                .Height = height
            End With 'innerplotposiotion


            ' Label on the left edge (X 0), anchored to the row's Y axis at Minimum so it sits at
            ' the bottom of the row. It shows the address and symbol, plus the description on a
            ' second line when one exists.
            m_annYText = New TextAnnotation
            With m_annYText
                .Font = New System.Drawing.Font("Arial", 9.0!)
                .ForeColor = m_color
                .Text = m_adresse.OPC_Adresse
                If String.IsNullOrWhiteSpace(m_bezeichnung) Then
                    .Text &= vbCrLf & m_symbol
                Else
                    .Text &= "  " & m_symbol & vbCrLf & m_bezeichnung
                End If
                .AxisY = m_Area.AxisY
                .X = 0
                .AnchorY = m_minimum
                .Alignment = Drawing.ContentAlignment.BottomLeft
                .Width = 40
            End With
            m_chart.Annotations.Add(m_annYText)
            ' Value readout at X 95 on the same axis; it shows "NaN" until Update or a cursor move
            ' writes a value.
            m_annYValue = New TextAnnotation
            With m_annYValue
                .Font = New System.Drawing.Font("Arial", 10.0!)
                .Text = "NaN"
                .AxisY = m_Area.AxisY
                .X = 95
                .AnchorY = m_minimum
            End With
            m_chart.Annotations.Add(m_annYValue)

            ' The red X cursor can be placed by the user; SetXCursorDate and Update move it in
            ' code.
            With .CursorX
                .IsUserEnabled = True
                .LineWidth = 2
                .LineColor = Color.Red
            End With


            ' Needs m_Area, which is already set above, and the chart's current pixel size.
            GroesseEinstellen()
        End With 'm_Area

        ' A step line draws the value as held until the next change. The X values are OLE
        ' Automation dates, which is why every point and cursor position uses ToOADate.
        m_Serie1 = New Series("Werte1" & m_ID)
        m_Serie1.ChartType = SeriesChartType.StepLine
        m_Serie1.Color = m_color
        m_Serie1.BorderWidth = 2
        m_Serie1.IsVisibleInLegend = False
        m_Serie1.XValueType = ChartValueType.DateTime
        m_chart.Series.Add(m_Serie1)
        m_Serie1.ChartArea = m_Area.Name
        ' #VALY and #VALX are chart keywords that the control replaces with the point's values
        ' when it shows the tooltip.
        m_Serie1.ToolTip = m_adresse.OPC_Adresse & vbCrLf & "Wert: #VALY" & vbCrLf & "Zeit: #VALX{d.M H:mm:ss}"
    End Sub

    Private Sub m_chart_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_chart.SizeChanged
        GroesseEinstellen()
    End Sub

    ''' <summary>
    ''' Converts the pixel layout into chart percentages. For a chart of 400 x 800 pixels with YPos
    ''' 40 and YHeight 30: Y is 10, height is 7.5 (9 with time labels, i.e. times 1.2), X is 12.5
    ''' and width is 100 - 12.5 - 1 = 86.5.
    ''' </summary>
    Private Sub GroesseEinstellen()
        ' A zero-sized chart (e.g. minimized) would divide by zero, so the layout is left
        ' unchanged then.
        If m_chart.Height > 0 And m_chart.Width > 0 Then

            Dim percYHeight = CSng((m_YHeight * 100) / m_chart.Height)
            Dim percYPosition = CSng((m_YPos * 100) / m_chart.Height)
            Dim percBezWidth = CSng((m_BezWidth * 100) / m_chart.Width)
            ' CInt rounds the percentage for about 10 pixels, e.g. 1000 / 800 = 1.25 becomes 1,
            ' and charts wider than 2000 pixels get 0.
            Dim repereWidth As Single = CInt(1000 / m_chart.Width) '10px

            If m_XBeschriftung Then 'mit Skalierung
                Dim einstellwertAcBereich As Single = (percYHeight * 12) / 10 'Skalierungenhöhe 12% von dem Chart Area Bereich
                m_Area.Position.Height = Range0_100(einstellwertAcBereich)
            Else
                m_Area.Position.Height = Range0_100(percYHeight)
            End If

            m_Area.Position.X = Range0_100(percBezWidth)
            m_Area.Position.Width = Range0_100((100 - percBezWidth) - repereWidth)
            m_Area.Position.Y = Range0_100(percYPosition)
        End If
    End Sub
    ''' <summary>
    ''' Clamps to 0..100 because chart element positions are percentages of the chart.
    ''' </summary>
    Private Function Range0_100(ByVal value As Single) As Single
        If value > 100 Then
            Return 100
        ElseIf value < 0 Then
            Return 0
        Else
            Return value
        End If
    End Function
    ''' <summary>
    ''' Called once per sampling cycle. When no value change has reset the counter, every 36000th
    ''' call stores the current value again through ValueInDB, which also resets the counter. This
    ''' keeps a recent row for LoadFromDBMin to find.
    ''' </summary>
    Public Sub CheckOnlineValue()
        m_nOnlineCount += 1
        If m_nOnlineCount > 35999 Then ' bei 100ms Abtastzeit einmal pro Stunde in DB schreiben
            'in die DB schreiben, falls länger kein Wertwechsel erkannt wurde
            Me.ValueInDB()
        End If
    End Sub

    ''' <summary>
    ''' Aktualisierung der ChartArea
    ''' </summary>
    Public Sub Update(ByVal dteMinChart As DateTime, ByVal dteMinView As DateTime, ByVal dteMaxView As DateTime, ByVal bEchtzeit As Boolean)
        ' Sets the visible time window. The cursor is moved to 1 ms before the window end when it
        ' is unset or outside the window.
        With m_Area.AxisX
            .Minimum = dteMinView.ToOADate()
            .Maximum = dteMaxView.ToOADate()
            If Double.IsNaN(m_Area.CursorX.Position) OrElse m_Area.CursorX.Position < .Minimum OrElse m_Area.CursorX.Position > .Maximum Then
                Dim t = dteMaxView.AddMilliseconds(-1)
                SetXCursorDate(t.ToOADate())
            End If
        End With

        If bEchtzeit Then
            Dim value As Single
            ' Reads the live value once per call; it is used for merging, the new point and the
            ' readout.
            value = m_adresse.GetValueSingle
            ' Drops leading points while more than three remain, the first lies before the chart
            ' start and the second before the view start. The last point before the view stays, so
            ' the step line still begins at the left edge.
            While m_Serie1.Points.Count > 3 AndAlso m_Serie1.Points(0).XValue < dteMinChart.ToOADate AndAlso m_Serie1.Points(1).XValue < dteMinView.ToOADate
                m_Serie1.Points.RemoveAt(0)
            End While

            ' Merges flat runs: when the last two points are real, both equal the current value
            ' and the older one is inside the view, the newest is removed before a fresh one is
            ' added. Points 5 at t1 and 5 at t2 with a current value of 5 therefore stay two
            ' points (t1 and now) instead of growing by one per tick.
            If m_Serie1.Points.Count > 1 AndAlso
                Not m_Serie1.Points(m_Serie1.Points.Count - 1).IsEmpty AndAlso
                Not m_Serie1.Points(m_Serie1.Points.Count - 2).IsEmpty AndAlso
                value = m_Serie1.Points(m_Serie1.Points.Count - 1).YValues(0) AndAlso
                value = m_Serie1.Points(m_Serie1.Points.Count - 2).YValues(0) AndAlso
                m_Serie1.Points(m_Serie1.Points.Count - 2).XValue > m_Area.AxisX.Minimum Then
                m_Serie1.Points.RemoveAt(m_Serie1.Points.Count - 1)
            End If

            If m_bAufzeichnungLaueft Then
                m_Serie1.Points.AddXY(DateTime.Now.ToOADate, value)
            End If
            ' In live mode the cursor follows the present time, overriding the placement done
            ' above.
            m_Area.CursorX.Position = (DateTime.Now.AddMilliseconds(-1)).ToOADate

            ' The Single is converted implicitly to its text form.
            Me.m_annYValue.Text = value
        End If
    End Sub

    Public Sub SetXCursor(ByVal xPos As Double)
        ' Converts a pixel X position of the chart into an axis value, i.e. an OLE date.
        Dim xZeit = Me.m_Area.AxisX.PixelPositionToValue(xPos)
        SetXCursorDate(xZeit)
    End Sub

    Public Sub SetXCursorDate(ByVal xZeit As DateTime)
        SetXCursorDate(xZeit.ToOADate)
    End Sub
    ''' <summary>
    ''' Moves the cursor and shows the stored value valid at that moment (the latest row at or
    ''' before it); any failure shows "NaN".
    ''' </summary>
    Public Sub SetXCursorDate(ByVal xZeit As Double)
        Try
            Me.m_Area.CursorX.Position = xZeit
            Dim value As Single
            value = LoadFromDBMin(xZeit)
            Me.m_annYValue.Text = value
        Catch ex As Exception
            Me.m_annYValue.Text = "NaN"
        End Try
    End Sub
    ''' <summary>
    ''' Returns Nothing, i.e. DateTime.MinValue, when the cursor has no position or cannot be read.
    ''' </summary>
    Public Function GetXCursor() As DateTime
        Try
            Dim d = Me.m_Area.CursorX.Position
            If Double.IsNaN(d) Then
                Return Nothing
            Else
                Return DateTime.FromOADate(d)
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Only a missing address counts as unconfigured; an empty string passes.
    ''' </summary>
    Public Function Check() As Boolean
        If m_adresse.OPC_Adresse Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Recording is paused until the first value change of the new group arrives in
    ''' OnValueSingleChange.
    ''' </summary>
    Sub AddOPCItem(ByVal gruppe As OPCUAGruppeVisValue)
        m_adresse.AddOPCItem(gruppe)
        m_bAufzeichnungLaueft = False
    End Sub
    Sub AddSPSItem(ByVal gruppe As SPSGruppeVisValue)
        m_adresse.AddSPSItem(gruppe)
        m_bAufzeichnungLaueft = False
    End Sub

    ''' <summary>
    ''' Stores e.value with the current time in its own context, then appends a point that uses the
    ''' live GetValueSingle value with the same time stamp. Database errors are swallowed, so the
    ''' chart is updated even when the write fails.
    ''' </summary>
    Private Sub OnValueSingleChange(Sender As Object, e As ValueSingleChangeEvent) Handles m_adresse.ValueSingleChange
        Dim nowTime = DateTime.Now
        ' onlinewerte in die DB schreiben
        If Not String.IsNullOrWhiteSpace(m_adresse.OPC_Adresse) Then
            Try
                Using con = New ModelSPSCon1
                    Dim log As New T_Logger With {.Adresse = m_adresse.OPC_Adresse, .Datum = nowTime, .Wert = e.value}
                    con.T_Logger.Add(log)
                    con.SaveChanges()
                End Using
            Catch ex As Exception
            End Try
        End If
        m_Serie1.Points.AddXY(nowTime.ToOADate, m_adresse.GetValueSingle())
        ' A change counts as a fresh row, so the hourly rewrite in CheckOnlineValue starts
        ' counting again.
        m_nOnlineCount = 0
        m_bAufzeichnungLaueft = True
        ' Trigger hier einfügen
        If m_bTriggerAngewaehlt = True Then
            ' While armed but not running, rows older than the pre-run window are pruned. With 10
            ' s pre-run, a window start of 12:00:00 and now 12:00:30, the limit is 12:00:20. The
            ' latest row between the start and 12:00:20, say 12:00:18, becomes the end of the
            ' deletion, so that row survives as the start value.
            If m_bTriggerAktiv = False Then
                'Triggerbereich löschen
                Dim triggerVorlaufDeleteTime As DateTime = nowTime.AddSeconds(m_nTriggerVorlaufsek * -1)
                If triggerVorlaufDeleteTime > m_dateTriggerBegin Then 'löschen ab Triggerstart
                    'aber maximale löscht bis er zeit des letzten nichtNULLwerts

                    Try
                        Dim con = New ModelSPSCon1
                        ' When no row matches, the Max over the empty set fails and the catch
                        ' skips the deletion.
                        Dim maxDateOfNonNullWerte As DateTime = (From log In con.T_Logger
                                                                Where log.Datum <= triggerVorlaufDeleteTime And log.Datum >= m_dateTriggerBegin And log.Adresse = m_adresse.OPC_Adresse
                                                                Order By log.Datum Descending).Take(1).Max(Function(log) log.Datum)

                        DBDeletePartWithoutNull(m_dateTriggerBegin, maxDateOfNonNullWerte)
                    Catch ex As Exception

                    End Try
                End If

            End If
            ' The stop check runs before the start check, so one value can end a running section
            ' and then be tested as a new start.
            If m_bTriggerAktiv Then
                m_Trigger.CheckTriggerStopp(e.value)
            End If
            m_Trigger.CheckTriggerStart(e.value)
        End If
        RaiseEvent ValueSingleChange(Me, e)
    End Sub
    ''' <summary>
    ''' Deletes rows of this address in the half-open range [_begin, _end), so the row at _end is
    ''' kept. It returns True when the save succeeds and False on any error.
    ''' </summary>
    Private Function DBDeletePartWithoutNull(_begin As DateTime, _end As DateTime) As Boolean
        Try
            Dim con = New ModelSPSCon1
            Dim itemsForDelete = From log In con.T_Logger
                                   Where log.Datum >= _begin And log.Datum < _end And log.Wert <> Nothing And log.Adresse = m_adresse.OPC_Adresse
            con.T_Logger.RemoveRange(itemsForDelete)
            con.SaveChanges()
            Return True
        Catch ex As Exception
        End Try
        Return False
    End Function


    ''' <summary>
    ''' DataBind replaces the series points with the stored rows of the window, in time order. A
    ''' point 1 ms before the window holds the last value before it, and a point 1 ms after the end
    ''' carries a value past the window, so the step line covers the whole window.
    ''' </summary>
    Public Sub LoadFromDB(ByVal dteMinChart As DateTime, ByVal dteMaxChart As DateTime)
        Try
            Dim con = New ModelSPSCon1
            Dim items = (From log In con.T_Logger
                        Where log.Datum >= dteMinChart And log.Datum <= dteMaxChart And log.Adresse = m_adresse.OPC_Adresse
                        Order By log.Datum)
            Dim list = items.ToList

            m_Serie1.Points.DataBind(list, "Datum", "Wert", Nothing)

            Dim nowValueXValue As Double = dteMinChart.AddMilliseconds(-1).ToOADate
            Dim nowValueYValue As Single = LoadFromDBMin(nowValueXValue)
            m_Serie1.Points.InsertXY(0, nowValueXValue, nowValueYValue)

            nowValueXValue = dteMaxChart.AddMilliseconds(1).ToOADate
            nowValueYValue = LoadFromDBMax(nowValueXValue)
            ' When no later row exists and values are being sampled (counter not 0), the live
            ' value closes the line instead of NaN.
            If Double.IsNaN(nowValueYValue) And m_nOnlineCount <> 0 Then
                nowValueYValue = m_adresse.GetValueSingle
            End If
            m_Serie1.Points.AddXY(nowValueXValue, nowValueYValue)

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Orders rows at or before the time newest first and keeps one; Min over that single row
    ''' returns its Wert. It returns NaN when there is no row, the value is NULL or the query fails.
    ''' </summary>
    Private Function LoadFromDBMin(ByVal xZeit As Double) As Single
        Dim returnValue As Single = Single.NaN
        Try
            Dim con = New ModelSPSCon1
            Dim zeit = DateTime.FromOADate(xZeit)
            Dim values1 = (From log In con.T_Logger
                            Where log.Datum <= zeit And log.Adresse = m_adresse.OPC_Adresse
                            Order By log.Datum Descending).Take(1)
            Dim value As Nullable(Of Single) = values1.Min(Function(log) log.Wert)
            If value.HasValue Then
                returnValue = value.Value
            End If

        Catch ex As Exception
        End Try
        Return returnValue
    End Function
    ''' <summary>
    ''' Orders rows at or after the time newest first and keeps one, so it returns the newest stored
    ''' value from that time on, or NaN.
    ''' </summary>
    Private Function LoadFromDBMax(ByVal xZeit As Double) As Single
        Dim returnValue As Single = Single.NaN
        Try
            Dim con = New ModelSPSCon1
            Dim zeit = DateTime.FromOADate(xZeit)
            Dim values1 = (From log In con.T_Logger
                            Where log.Datum >= zeit And log.Adresse = m_adresse.OPC_Adresse
                            Order By log.Datum Descending).Take(1)
            Dim value As Nullable(Of Single) = values1.Max(Function(log) log.Wert)
            If value.HasValue Then
                returnValue = value.Value
            End If
        Catch ex As Exception
        End Try
        Return returnValue
    End Function
    Sub ValueInDB()
        ' The 1 ms offset places the row just after any row stored at the same instant.
        ValueInDB(DateTime.Now.AddMilliseconds(1))
    End Sub
    ''' <summary>
    ''' Stores the live value at the given time. The counter is reset even when the address is blank
    ''' or the write fails.
    ''' </summary>
    Sub ValueInDB(ByVal _time As DateTime)
        ' onlinewerte in die DB schreiben
        If Not String.IsNullOrWhiteSpace(m_adresse.OPC_Adresse) Then
            Try
                Dim con = New ModelSPSCon1
                Dim log As New T_Logger With {.Adresse = m_adresse.OPC_Adresse, .Datum = _time, .Wert = m_adresse.GetValueSingle}
                con.T_Logger.Add(log)
                con.SaveChanges()
            Catch ex As Exception
            End Try
        End If
        m_nOnlineCount = 0
    End Sub
    Sub ValueEndInDB()
        ' 10 ms ahead of now, so the NULL marker comes after rows stored just before it.
        ValueEndInDB(DateTime.Now.AddMilliseconds(10))
    End Sub
    Sub ValueEndInDB(ByVal _time As DateTime)
        ' Wert als NULL bei Stoppzeit in die DB schreiben
        ' Buchten, im Zustand 1, die nach der checkzeit ausgeschaltet wurden, markieren
        If Not String.IsNullOrWhiteSpace(m_adresse.OPC_Adresse) Then

            ' wenn letzter Wert 1 ist, NULL-Wert schreiben
            Dim lastvalueisTrue As Boolean = False
            Try
                Dim con = New ModelSPSCon1
                ' A NULL Wert marks the end of a recorded section, which leaves a gap in the
                ' stored line.
                Dim log As New T_Logger With {.Adresse = m_adresse.OPC_Adresse, .Datum = _time, .Wert = Nothing}
                con.T_Logger.Add(log)
                con.SaveChanges()
            Catch ex As Exception
            End Try

            If lastvalueisTrue Then
                'letzten Wert vor Nullwert auf 0 setzen
                Try
                    Dim minTime = _time.AddMilliseconds(-500)
                    Dim maxTime = _time.AddMilliseconds(500)
                    Dim con = New ModelSPSCon1
                    Dim valueBeforeNull = (From log In con.T_Logger
                                            Where log.Datum > minTime And log.Datum < maxTime And log.Adresse = m_adresse.OPC_Adresse
                                            Order By log.Datum Descending).First
                    valueBeforeNull.Wert = Nothing
                    con.SaveChanges()
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Arms trigger mode: from now on OnValueSingleChange prunes rows older than the pre-run
    ''' window, measured from _triggerBegin.
    ''' </summary>
    Public Sub BeginTrigger(ByVal _triggerBegin As DateTime, ByVal _maxTriggerVorlaufsek As Integer)
        m_nTriggerVorlaufsek = _maxTriggerVorlaufsek
        m_dateTriggerBegin = _triggerBegin
        m_bTriggerAngewaehlt = True
    End Sub
    ''' <summary>
    ''' Closes a running section with StoppTrigger before clearing both flags; otherwise no boundary
    ''' rows are written.
    ''' </summary>
    Public Sub EndTrigger(ByVal _triggerStopp As DateTime)
        If m_bTriggerAktiv Then
            StoppTrigger(_triggerStopp)
        End If
        m_bTriggerAngewaehlt = False
        m_bTriggerAktiv = False
    End Sub
    ''' <summary>
    ''' Copies the latest stored value at or before the start time as a new row at exactly that
    ''' time, so the triggered section starts with a value. Nothing is written when no earlier row
    ''' exists.
    ''' </summary>
    Sub StartTrigger(ByVal _startzeit As DateTime)
        ' Trigger das letzte Wert vor der Starzeit als Start
        m_bTriggerAktiv = True
        Try
            Dim con = New ModelSPSCon1
            Dim value1 = (From log In con.T_Logger
                            Where log.Datum <= _startzeit And log.Adresse = m_adresse.OPC_Adresse
                            Order By log.Datum Descending).Take(1)
            Dim tmpvalue As Nullable(Of Single) = value1.Min(Function(log) log.Wert)
            If tmpvalue.HasValue Then
                Dim log As New T_Logger With {.Adresse = m_adresse.OPC_Adresse, .Datum = _startzeit, .Wert = tmpvalue}
                con.T_Logger.Add(log)
                con.SaveChanges()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Sub StoppTrigger(ByVal _triggerStopp As DateTime)
        ' Trigger das letzte Wert vor der Stoppzeit als Ende und danach eine NULL eintragen
        ' Buchten, im Zustand 1, die nach der checkzeit ausgeschaltet wurden, markieren
        'onlinewerte in die DB schreiben, da die in dieser zeit die Punkte der Linie 0 immer angegangen wurden
        ValueInDB(_triggerStopp.AddMilliseconds(-10))
        ' The value rows 10 ms before and after the NULL marker keep the current level on both
        ' sides of the gap.
        ValueEndInDB(_triggerStopp)
        ValueInDB(_triggerStopp.AddMilliseconds(10))
        m_bTriggerAktiv = False
        ' The next pruning window starts at the stop time, so rows of the finished section are
        ' never pruned.
        m_dateTriggerBegin = _triggerStopp
    End Sub
    Public Sub AddServerMessage(ByRef parent As XElement)
        ' Snapshot of address, texts, live value and format as one attribute-only element added to
        ' the caller's element.
        Dim newItem As XElement = <NowItem adresse=<%= m_adresse.OPC_Adresse %> symbol=<%= Me.m_symbol %> beschreib=<%= Me.m_bezeichnung %> wert=<%= m_adresse.GetValueSingle %> format=<%= m_adresse.OPC_Format %>/>
        parent.Add(newItem)
    End Sub
    Sub SerializeXML(ByRef parent As XElement)
        ' Element names must match those read in DeserializeXML. Format is written as its enum
        ' name and Color as HTML text; the trigger adds its own child elements inside this one.
        Dim logz As New XElement("Logzeile")
        logz.Add(New XAttribute("id", m_ID))

        Dim newItem As New XElement("Adresse")
        newItem.Add(m_adresse.OPC_Adresse)
        logz.Add(newItem)

        newItem = New XElement("Format")
        newItem.Add(m_adresse.OPC_Format)
        logz.Add(newItem)

        newItem = New XElement("Kommastelle")
        newItem.Add(m_adresse.OPC_Kommastelle)
        logz.Add(newItem)

        newItem = New XElement("Symbol")
        newItem.Add(m_symbol)
        logz.Add(newItem)

        newItem = New XElement("Bezeichnung")
        newItem.Add(m_bezeichnung)
        logz.Add(newItem)

        newItem = New XElement("Minimum")
        newItem.Add(m_minimum)
        logz.Add(newItem)

        newItem = New XElement("Maximum")
        newItem.Add(m_maximum)
        logz.Add(newItem)

        newItem = New XElement("YPos")
        newItem.Add(m_YPos)
        logz.Add(newItem)

        newItem = New XElement("YHeight")
        newItem.Add(m_YHeight)
        logz.Add(newItem)

        newItem = New XElement("BezWidth")
        newItem.Add(m_BezWidth)
        logz.Add(newItem)

        newItem = New XElement("Color")
        newItem.Add(System.Drawing.ColorTranslator.ToHtml(m_color))
        logz.Add(newItem)

        newItem = New XElement("Aktiv")
        newItem.Add(m_aktiv)
        logz.Add(newItem)

        newItem = New XElement("YIntervall")
        newItem.Add(Me.m_YIntervall)
        logz.Add(newItem)

        Me.m_Trigger.SerializeXML(logz)

        parent.Add(logz)
    End Sub
    Function DeserializeXML(ByRef parent As XElement) As Boolean
        ' Matches by the id attribute, so the ID must be set before calling. No match or several
        ' matches return False with nothing changed.
        Dim elements = (From ele In parent.Elements("Logzeile") Where ele.@id = CStr(m_ID))
        If elements.Count = 1 Then
            Dim el = elements.First

            Try
                ' Each Elements(...).Value reads the first matching child. Numbers are converted
                ' implicitly, and a missing or invalid number aborts with False; fields assigned
                ' before it keep their new values.
                m_adresse.OPC_Adresse = el.Elements("Adresse").Value
                ' TryParse does not throw, so invalid format text does not abort loading.
                [Enum].TryParse(el.Elements("Format").Value, m_adresse.OPC_Format)
                m_adresse.OPC_Kommastelle = el.Elements("Kommastelle").Value
                m_bezeichnung = el.Elements("Bezeichnung").Value
                m_minimum = el.Elements("Minimum").Value
                m_maximum = el.Elements("Maximum").Value
                m_YPos = el.Elements("YPos").Value
                m_YHeight = el.Elements("YHeight").Value
                m_BezWidth = el.Elements("BezWidth").Value
            Catch ex As Exception
                Return False
            End Try
            ' The optional fields each fall back on failure: Blue, active, interval 0 and an empty
            ' symbol.
            Try
                Dim hex = el.Elements("Color").Value
                m_color = System.Drawing.ColorTranslator.FromHtml(hex)
            Catch ex As Exception
                m_color = Drawing.Color.Blue
            End Try
            Try
                m_aktiv = el.Elements("Aktiv").Value
            Catch ex As Exception
                m_aktiv = True
            End Try
            Try
                m_YIntervall = el.Elements("YIntervall").Value
            Catch ex As Exception
                m_YIntervall = 0
            End Try
            Try
                m_symbol = el.Elements("Symbol").Value
            Catch ex As Exception
                m_symbol = ""
            End Try
            ' Trigger settings are read from the same Logzeile element they were written to.
            Me.m_Trigger.DeserializeXML(el)
            Return True
        End If
        Return False

    End Function
End Class
