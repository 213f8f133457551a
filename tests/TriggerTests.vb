Imports SPSLoggerXP

Public Class TriggerTests

    <Fact>
    Public Sub EachComparisonFiresOnlyForItsValuesAndOnlyWhenActive()
        ' Only EinVergleich and EinAktiv change in the loop. The stop side stays at Kleiner 5 and
        ' active.
        Dim t As New Trigger With {.EinVergleichswert = 10, .AusVergleichswert = 5, .AusAktiv = True}
        ' Each triple holds the results for 9.5, 10 and 10.5 in that order. For example,
        ' KleinerGleich gives 9.5 ≤ 10 true, 10 ≤ 10 true, 10.5 false.
        Dim cases As New Dictionary(Of Trigger.Vergleich, Boolean()) From {
            {Trigger.Vergleich.Gleich, {False, True, False}}, {Trigger.Vergleich.Ungleich, {True, False, True}},
            {Trigger.Vergleich.Kleiner, {True, False, False}}, {Trigger.Vergleich.KleinerGleich, {True, True, False}},
            {Trigger.Vergleich.Groesser, {False, False, True}}, {Trigger.Vergleich.GroesserGleich, {False, True, True}}}
        For Each c In cases
            t.EinVergleich = c.Key
            t.EinAktiv = False
            ' 11 would satisfy Ungleich, Groesser and GroesserGleich, yet an inactive start never
            ' fires.
            Assert.False(t.IsTriggerStart(11))
            t.EinAktiv = True
            Assert.Equal(c.Value, {t.IsTriggerStart(9.5F), t.IsTriggerStart(10), t.IsTriggerStart(10.5F)})
        Next
        t.AusVergleich = Trigger.Vergleich.Kleiner
        ' Kleiner is strict: 4 stops and 5 does not.
        Assert.Equal({True, False}, {t.IsTriggerStopp(4), t.IsTriggerStopp(5)})
    End Sub

    <Fact>
    Public Sub XmlRoundTripGivesBackEverySetting()
        ' Saved in one culture, loaded in one with a decimal comma.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Dim t As New Trigger With {.EinAktiv = True, .EinVergleich = Trigger.Vergleich.Groesser, .EinVergleichswert = 10.5F, .EinVorlauf = 2,
                                   .AusAktiv = True, .AusVergleich = Trigger.Vergleich.KleinerGleich, .AusVergleichswert = -5, .AusNachlauf = 3}
        Dim parent As New Xml.Linq.XElement("Logzeile")
        t.SerializeXML(parent)
        Dim back As New Trigger
        ' Only deserialization runs under de-DE. 10.5 must still come back as 10.5 and not be
        ' misread because of the decimal comma.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.True(back.DeserializeXML(parent))
        Finally
            ' The culture is restored in Finally, so later tests on this thread keep their
            ' culture.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Equal({"True", "Groesser", "10.5", "2", "True", "KleinerGleich", "-5", "3"},
                     {back.EinAktiv.ToString(), back.EinVergleich.ToString(), back.EinVergleichswert.ToString(Globalization.CultureInfo.InvariantCulture), back.EinVorlauf.ToString(),
                      back.AusAktiv.ToString(), back.AusVergleich.ToString(), back.AusVergleichswert.ToString(), back.AusNachlauf.ToString()})
        ' Without exactly one Trigger element nothing is read.
        parent.Add(New Xml.Linq.XElement("Trigger"))
        ' With a second Trigger child added, DeserializeXML returns False.
        Assert.False(New Trigger().DeserializeXML(parent))
    End Sub
End Class
