''' <summary>
''' Holds a start condition and a stop condition, each made of an active flag, a comparison
''' operator, a Single threshold and a seconds value (Vorlauf for start, Nachlauf for stop). Callers
''' feed each new value to CheckTriggerStart or CheckTriggerStopp, which test it through
''' IsTriggerStart or IsTriggerStopp and raise TriggerStart or TriggerStopp with both the Vorlauf
''' and the Nachlauf values. No earlier value is kept, so a condition that stays true raises its
''' event on every check. Settings are saved to and restored from a Trigger child element by
''' SerializeXML and DeserializeXML.
''' </summary>
Public Class Trigger
    Implements ICloneable

    Private m_bEinAktiv As Boolean
    ''' <summary>
    ''' Starts as 0, which is not a Vergleich member, so an active condition never matches until an
    ''' operator is set.
    ''' </summary>
    Private m_EinVergleich As Vergleich
    Private m_sEinWert As Single
    Private m_nEinVorlaufSek As Integer
    Private m_bAusAktiv As Boolean
    Private m_AusVergleich As Vergleich
    Private m_sAusWert As Single
    Private m_nAusNachlaufSek As Integer

    ''' <summary>
    ''' Members are written to XML by name, and Enum.TryParse reads them back by name or by number.
    ''' </summary>
    Public Enum Vergleich
        Gleich = 1
        Ungleich = 2
        Kleiner = 3
        KleinerGleich = 4
        Groesser = 5
        GroesserGleich = 6
    End Enum

    Public Event TriggerStart(ByVal Sender As Object, ByVal e As TriggerEvent)
    Public Event TriggerStopp(ByVal Sender As Object, ByVal e As TriggerEvent)

    Public Property EinAktiv() As Boolean
        Get
            Return m_bEinAktiv
        End Get
        Set(ByVal Value As Boolean)
            m_bEinAktiv = Value
        End Set
    End Property

    Public Property EinVergleich() As Vergleich
        Get
            Return m_EinVergleich
        End Get
        Set(ByVal Value As Vergleich)
            m_EinVergleich = Value
        End Set
    End Property

    Public Property EinVergleichswert() As Single
        Get
            Return m_sEinWert
        End Get
        Set(ByVal Value As Single)
            m_sEinWert = Value
        End Set
    End Property

    Public Property EinVorlauf() As Integer
        Get
            Return m_nEinVorlaufSek
        End Get
        Set(ByVal Value As Integer)
            m_nEinVorlaufSek = Value
        End Set
    End Property

    Public Property AusAktiv() As Boolean
        Get
            Return m_bAusAktiv
        End Get
        Set(ByVal Value As Boolean)
            m_bAusAktiv = Value
        End Set
    End Property

    Public Property AusVergleich() As Vergleich
        Get
            Return m_AusVergleich
        End Get
        Set(ByVal Value As Vergleich)
            m_AusVergleich = Value
        End Set
    End Property

    Public Property AusVergleichswert() As Single
        Get
            Return m_sAusWert
        End Get
        Set(ByVal Value As Single)
            m_sAusWert = Value
        End Set
    End Property

    Public Property AusNachlauf() As Integer
        Get
            Return m_nAusNachlaufSek
        End Get
        Set(ByVal Value As Integer)
            m_nAusNachlaufSek = Value
        End Set
    End Property

    ''' <summary>
    ''' MemberwiseClone also copies the event backing fields, so a clone raises its events to the
    ''' same subscribers as the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        Return Me.MemberwiseClone()

    End Function

    Public Function Kurztext() As String

        ' The combined case has to be tested first; otherwise a trigger with both conditions
        ' active would return Start.
        If (m_bEinAktiv And m_bAusAktiv) Then
            Return My.Resources.Resources.Start_Stopp
        End If
        If (m_bEinAktiv) Then
            Return My.Resources.Resources.Start
        End If
        If (m_bAusAktiv) Then
            Return My.Resources.Resources.Stopp
        End If
        Return My.Resources.Resources.Kein_Trigger

    End Function

    ''' <summary>
    ''' Example: EinAktiv, Groesser and 50 with value 60 gives True, and TriggerStart carries
    ''' (EinVorlauf, AusNachlauf).
    ''' </summary>
    Public Function CheckTriggerStart(ByVal _value As Single) As Boolean
        If (Me.IsTriggerStart(_value) = True) Then
            Dim ev As New TriggerEvent(m_nEinVorlaufSek, m_nAusNachlaufSek)
            RaiseEvent TriggerStart(Me, ev)
            Return True
        End If
        Return False
    End Function

    Public Function CheckTriggerStopp(ByVal _value As Single) As Boolean
        If (Me.IsTriggerStopp(_value) = True) Then
            Dim ev As New TriggerEvent(m_nEinVorlaufSek, m_nAusNachlaufSek)
            RaiseEvent TriggerStopp(Me, ev)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns False when the start condition is inactive or the operator is not one of the six
    ''' members; Gleich and Ungleich compare the Singles exactly.
    ''' </summary>
    Public Function IsTriggerStart(ByVal _value As Single) As Boolean

        If (m_bEinAktiv = False) Then Return False

        Select Case m_EinVergleich
            Case Is = Vergleich.Gleich
                Return (_value = m_sEinWert)
            Case Is = Vergleich.Ungleich
                Return (_value <> m_sEinWert)
            Case Is = Vergleich.Kleiner
                Return (_value < m_sEinWert)
            Case Is = Vergleich.KleinerGleich
                Return (_value <= m_sEinWert)
            Case Is = Vergleich.Groesser
                Return (_value > m_sEinWert)
            Case Is = Vergleich.GroesserGleich
                Return (_value >= m_sEinWert)
        End Select
        Return False

    End Function

    ''' <summary>
    ''' Mirrors IsTriggerStart for the stop condition, using the Aus fields.
    ''' </summary>
    Public Function IsTriggerStopp(ByVal _value As Single) As Boolean

        If (m_bAusAktiv = False) Then Return False

        Select Case m_AusVergleich
            Case Is = Vergleich.Gleich
                Return (_value = m_sAusWert)
            Case Is = Vergleich.Ungleich
                Return (_value <> m_sAusWert)
            Case Is = Vergleich.Kleiner
                Return (_value < m_sAusWert)
            Case Is = Vergleich.KleinerGleich
                Return (_value <= m_sAusWert)
            Case Is = Vergleich.Groesser
                Return (_value > m_sAusWert)
            Case Is = Vergleich.GroesserGleich
                Return (_value >= m_sAusWert)
        End Select
        Return False

    End Function

    ''' <summary>
    ''' XElement writes the Booleans as true or false, the enums by member name and the Singles in
    ''' invariant format, so the parser below reads them back regardless of culture.
    ''' </summary>
    Public Sub SerializeXML(ByRef parent As System.Xml.Linq.XElement)

        Dim triggerElement As New System.Xml.Linq.XElement("Trigger")
        triggerElement.Add(New System.Xml.Linq.XElement("EinAktiv", m_bEinAktiv))
        triggerElement.Add(New System.Xml.Linq.XElement("EinVergleich", m_EinVergleich))
        triggerElement.Add(New System.Xml.Linq.XElement("EinVergleichswert", m_sEinWert))
        triggerElement.Add(New System.Xml.Linq.XElement("EinVorlauf", m_nEinVorlaufSek))
        triggerElement.Add(New System.Xml.Linq.XElement("AusAktiv", m_bAusAktiv))
        triggerElement.Add(New System.Xml.Linq.XElement("AusVergleich", m_AusVergleich))
        triggerElement.Add(New System.Xml.Linq.XElement("AusVergleichswert", m_sAusWert))
        triggerElement.Add(New System.Xml.Linq.XElement("AusNachlauf", m_nAusNachlaufSek))

        parent.Add(triggerElement)

    End Sub

    Public Function DeserializeXML(ByRef parent As System.Xml.Linq.XElement) As Boolean

        ' Only exactly one Trigger child is accepted; with zero or several the method returns
        ' False and leaves every field unchanged.
        Dim triggerElements = (From e In parent.Elements("Trigger") Select e)

        If (triggerElements.Count = 1) Then

            With triggerElements.First()
                ' Fields are assigned in order, so a failing parse leaves the fields before it
                ' updated and returns False.
                Try
                    m_bEinAktiv = CType(.<EinAktiv>.Value, Boolean)
                    ' The TryParse result is ignored; on failure the operator becomes 0, which
                    ' disables that condition.
                    System.Enum.TryParse(Of Vergleich)(.<EinVergleich>.Value, m_EinVergleich)
                    m_sEinWert = Single.Parse(.<EinVergleichswert>.Value, Globalization.CultureInfo.InvariantCulture)
                    m_nEinVorlaufSek = CType(.<EinVorlauf>.Value, Integer)
                    m_bAusAktiv = CType(.<AusAktiv>.Value, Boolean)
                    System.Enum.TryParse(Of Vergleich)(.<AusVergleich>.Value, m_AusVergleich)
                    m_sAusWert = Single.Parse(.<AusVergleichswert>.Value, Globalization.CultureInfo.InvariantCulture)
                    m_nAusNachlaufSek = CType(.<AusNachlauf>.Value, Integer)
                Catch ex As Exception
                    Return False
                End Try
            End With
            Return True
        End If

        Return False

    End Function

End Class
