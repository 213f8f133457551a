Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("SPSLoggerXP.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property Abbruch_Update() As String
            Get
                Return ResourceManager.GetString("Abbruch_Update", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Aenderungen_speichern() As String
            Get
                Return ResourceManager.GetString("Aenderungen_speichern", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alle_Einstellungen_zurückgesetzt() As String
            Get
                Return ResourceManager.GetString("Alle_Einstellungen_zurückgesetzt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alle_Logdaten_geloescht() As String
            Get
                Return ResourceManager.GetString("Alle_Logdaten_geloescht", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Anwendung_gestartet() As String
            Get
                Return ResourceManager.GetString("Anwendung_gestartet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Aufgezeichnete_Daten_wirklich_loeschen() As String
            Get
                Return ResourceManager.GetString("Aufgezeichnete_Daten_wirklich_loeschen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Bestehende_Daten_ueberschreiben() As String
            Get
                Return ResourceManager.GetString("Bestehende_Daten_ueberschreiben", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Bitte_erfassen_Sie_mindestens_einen_Starttrigger() As String
            Get
                Return ResourceManager.GetString("Bitte_erfassen_Sie_mindestens_einen_Starttrigger", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Bitte_pruefen_Sie_die_Netzwerkverbindung() As String
            Get
                Return ResourceManager.GetString("Bitte_pruefen_Sie_die_Netzwerkverbindung", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Client_Nr() As String
            Get
                Return ResourceManager.GetString("Client_Nr", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Das_Update_wird_installiert_und_SPSLogger_wird_neu_gestartet() As String
            Get
                Return ResourceManager.GetString("Das_Update_wird_installiert_und_SPSLogger_wird_neu_gestartet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Datei() As String
            Get
                Return ResourceManager.GetString("Datei", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Datei_kann_nicht_geladen_werden() As String
            Get
                Return ResourceManager.GetString("Datei_kann_nicht_geladen_werden", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dateiversion_ist_unterschiedlich() As String
            Get
                Return ResourceManager.GetString("Dateiversion_ist_unterschiedlich", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Daten_erfolgreich_exportiert() As String
            Get
                Return ResourceManager.GetString("Daten_erfolgreich_exportiert", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Daten_erfolgreich_importiert() As String
            Get
                Return ResourceManager.GetString("Daten_erfolgreich_importiert", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Daten_geloescht_Importieren_laeuft() As String
            Get
                Return ResourceManager.GetString("Daten_geloescht_Importieren_laeuft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Datum() As String
            Get
                Return ResourceManager.GetString("Datum", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Der_Update_Vorgang_wurde_abgebrochen() As String
            Get
                Return ResourceManager.GetString("Der_Update_Vorgang_wurde_abgebrochen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Die_Ueberpruefung_nach_Updates_ist_fehlgeschlagen() As String
            Get
                Return ResourceManager.GetString("Die_Ueberpruefung_nach_Updates_ist_fehlgeschlagen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Ein_Update_ist_verfuegbar() As String
            Get
                Return ResourceManager.GetString("Ein_Update_ist_verfuegbar", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Ein_wichtiges_Update_ist_verfuegbar() As String
            Get
                Return ResourceManager.GetString("Ein_wichtiges_Update_ist_verfuegbar", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Erneuter_Verbindungsversuch_in_20_sek() As String
            Get
                Return ResourceManager.GetString("Erneuter_Verbindungsversuch_in_20_sek", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Erwartete_Version() As String
            Get
                Return ResourceManager.GetString("Erwartete_Version", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Es_sind_keine_Eintraege_vorhanden() As String
            Get
                Return ResourceManager.GetString("Es_sind_keine_Eintraege_vorhanden", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Es_sind_keine_Trigger_vorhanden() As String
            Get
                Return ResourceManager.GetString("Es_sind_keine_Trigger_vorhanden", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Exportieren_laeuft() As String
            Get
                Return ResourceManager.GetString("Exportieren_laeuft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Falsches_Format() As String
            Get
                Return ResourceManager.GetString("Falsches_Format", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehler() As String
            Get
                Return ResourceManager.GetString("Fehler", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehler_Datei_laden() As String
            Get
                Return ResourceManager.GetString("Fehler_Datei_laden", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehler_Datei_speichern() As String
            Get
                Return ResourceManager.GetString("Fehler_Datei_speichern", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehler_Update() As String
            Get
                Return ResourceManager.GetString("Fehler_Update", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehler_beim_Exportieren_von_Daten() As String
            Get
                Return ResourceManager.GetString("Fehler_beim_Exportieren_von_Daten", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehler_beim_Importieren_von_Daten() As String
            Get
                Return ResourceManager.GetString("Fehler_beim_Importieren_von_Daten", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehler_beim_Laden_der_Datei() As String
            Get
                Return ResourceManager.GetString("Fehler_beim_Laden_der_Datei", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehler_beim_Loeschen_der_Logdaten() As String
            Get
                Return ResourceManager.GetString("Fehler_beim_Loeschen_der_Logdaten", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehler_beim_Schliessen_der_Verbindung() As String
            Get
                Return ResourceManager.GetString("Fehler_beim_Schliessen_der_Verbindung", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehler_beim_Speichern_der_Datei() As String
            Get
                Return ResourceManager.GetString("Fehler_beim_Speichern_der_Datei", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehler_beim_Speichern_der_Daten_aus_der_Tabelle_T_Logger() As String
            Get
                Return ResourceManager.GetString("Fehler_beim_Speichern_der_Daten_aus_der_Tabelle_T_Logger", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehler_beim_Starten_des_Servers() As String
            Get
                Return ResourceManager.GetString("Fehler_beim_Starten_des_Servers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehler_beim_Warten_auf_Clients() As String
            Get
                Return ResourceManager.GetString("Fehler_beim_Warten_auf_Clients", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Herunterladen_des_Updates_laeuft() As String
            Get
                Return ResourceManager.GetString("Herunterladen_des_Updates_laeuft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Kein_Trigger() As String
            Get
                Return ResourceManager.GetString("Kein_Trigger", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Keine_Datei() As String
            Get
                Return ResourceManager.GetString("Keine_Datei", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Loeschen() As String
            Get
                Return ResourceManager.GetString("Loeschen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Neue_Version() As String
            Get
                Return ResourceManager.GetString("Neue_Version", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Neustart() As String
            Get
                Return ResourceManager.GetString("Neustart", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Offline() As String
            Get
                Return ResourceManager.GetString("Offline", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Online() As String
            Get
                Return ResourceManager.GetString("Online", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SPSLogM_XML_Dateien_Filter() As String
            Get
                Return ResourceManager.GetString("SPSLogM_XML_Dateien_Filter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SPSLogger_aktuell() As String
            Get
                Return ResourceManager.GetString("SPSLogger_aktuell", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SPSLogger_ist_auf_dem_neusten_Stand() As String
            Get
                Return ResourceManager.GetString("SPSLogger_ist_auf_dem_neusten_Stand", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SPSLogger_wurde_aktualisert_Neustart_durchfuehren() As String
            Get
                Return ResourceManager.GetString("SPSLogger_wurde_aktualisert_Neustart_durchfuehren", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Serverdienst_beendet() As String
            Get
                Return ResourceManager.GetString("Serverdienst_beendet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Serverdienst_gestartet() As String
            Get
                Return ResourceManager.GetString("Serverdienst_gestartet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Speichern() As String
            Get
                Return ResourceManager.GetString("Speichern", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Sprache_Neustart_Noetig() As String
            Get
                Return ResourceManager.GetString("Sprache_Neustart_Noetig", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Start() As String
            Get
                Return ResourceManager.GetString("Start", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Start_Stopp() As String
            Get
                Return ResourceManager.GetString("Start_Stopp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Stopp() As String
            Get
                Return ResourceManager.GetString("Stopp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Suche_nach_Updates_laeuft() As String
            Get
                Return ResourceManager.GetString("Suche_nach_Updates_laeuft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_CSV_Dateien_Filter() As String
            Get
                Return ResourceManager.GetString("Text_CSV_Dateien_Filter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Trigger_fehlt() As String
            Get
                Return ResourceManager.GetString("Trigger_fehlt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Trotzdem_laden() As String
            Get
                Return ResourceManager.GetString("Trotzdem_laden", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Update_nicht_moeglich() As String
            Get
                Return ResourceManager.GetString("Update_nicht_moeglich", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Update_verfuegbar() As String
            Get
                Return ResourceManager.GetString("Update_verfuegbar", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbinden_() As String
            Get
                Return ResourceManager.GetString("Verbinden_", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_Ein_Aus() As String
            Get
                Return ResourceManager.GetString("Verbindung_Ein_Aus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_OPC_Server_konnte_nicht_hergestellt_werden() As String
            Get
                Return ResourceManager.GetString("Verbindung_OPC_Server_konnte_nicht_hergestellt_werden", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_aufbauen_zu() As String
            Get
                Return ResourceManager.GetString("Verbindung_aufbauen_zu", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_aufgebaut() As String
            Get
                Return ResourceManager.GetString("Verbindung_aufgebaut", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_beendet() As String
            Get
                Return ResourceManager.GetString("Verbindung_beendet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_konnte_nicht_korrekt_geschlossen_werden() As String
            Get
                Return ResourceManager.GetString("Verbindung_konnte_nicht_korrekt_geschlossen_werden", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_trennen() As String
            Get
                Return ResourceManager.GetString("Verbindung_trennen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_unterbrochen() As String
            Get
                Return ResourceManager.GetString("Verbindung_unterbrochen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_unterbrochen_Kein_Lebensbit_empfangen() As String
            Get
                Return ResourceManager.GetString("Verbindung_unterbrochen_Kein_Lebensbit_empfangen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_wird_getrennt() As String
            Get
                Return ResourceManager.GetString("Verbindung_wird_getrennt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_zu_OPC_Server_hergestellt() As String
            Get
                Return ResourceManager.GetString("Verbindung_zu_OPC_Server_hergestellt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_zu_SPS_hergestellt() As String
            Get
                Return ResourceManager.GetString("Verbindung_zu_SPS_hergestellt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindungsfehler() As String
            Get
                Return ResourceManager.GetString("Verbindungsfehler", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Version_der_Datei() As String
            Get
                Return ResourceManager.GetString("Version_der_Datei", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Warnung() As String
            Get
                Return ResourceManager.GetString("Warnung", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Werte() As String
            Get
                Return ResourceManager.GetString("Werte", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Werte_werden_geloescht() As String
            Get
                Return ResourceManager.GetString("Werte_werden_geloescht", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property XML_Dateien_Filter() As String
            Get
                Return ResourceManager.GetString("XML_Dateien_Filter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property geladen() As String
            Get
                Return ResourceManager.GetString("geladen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property gespeichert() As String
            Get
                Return ResourceManager.GetString("gespeichert", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property http_spslog_ch_anleitung() As String
            Get
                Return ResourceManager.GetString("http_spslog_ch_anleitung", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property konnte_nicht_geladen_werden() As String
            Get
                Return ResourceManager.GetString("konnte_nicht_geladen_werden", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property konnte_nicht_gespeichert_werden() As String
            Get
                Return ResourceManager.GetString("konnte_nicht_gespeichert_werden", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
