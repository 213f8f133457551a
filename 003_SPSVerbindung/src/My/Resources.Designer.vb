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
                    resourceMan = New Global.System.Resources.ResourceManager("SPSVerbindung.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property AS511_Protokoll() As String
            Get
                Return ResourceManager.GetString("AS511_Protokoll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Adapter_initialisieren() As String
            Get
                Return ResourceManager.GetString("Adapter_initialisieren", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Adapter_wieder_freigeben() As String
            Get
                Return ResourceManager.GetString("Adapter_wieder_freigeben", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Adresse_zu_kurz_Mindestens_3_Zeichen_noetig() As String
            Get
                Return ResourceManager.GetString("Adresse_zu_kurz_Mindestens_3_Zeichen_noetig", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Baudrate() As String
            Get
                Return ResourceManager.GetString("Baudrate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DP_Protokoll_mit_NetLinkPro() As String
            Get
                Return ResourceManager.GetString("DP_Protokoll_mit_NetLinkPro", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Die_Verbindungssuche_kann_mehrere_Minuten_dauern() As String
            Get
                Return ResourceManager.GetString("Die_Verbindungssuche_kann_mehrere_Minuten_dauern", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Direkte_Verbindung_zur_SPS_ueber_IP_Adresse_suchen() As String
            Get
                Return ResourceManager.GetString("Direkte_Verbindung_zur_SPS_ueber_IP_Adresse_suchen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Direkte_Verbindung_zur_SPS_ueber_MPI_Adapter_suchen() As String
            Get
                Return ResourceManager.GetString("Direkte_Verbindung_zur_SPS_ueber_MPI_Adapter_suchen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Erstes_Zeichen_in_der_Adresse_ist_ungueltig() As String
            Get
                Return ResourceManager.GetString("Erstes_Zeichen_in_der_Adresse_ist_ungueltig", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Es_ist_keine_Netzwerkverbindung_verfügbar() As String
            Get
                Return ResourceManager.GetString("Es_ist_keine_Netzwerkverbindung_verfügbar", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehlende_Angabe_eines_DBs_vor_dem_Komma() As String
            Get
                Return ResourceManager.GetString("Fehlende_Angabe_eines_DBs_vor_dem_Komma", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehlende_Angabe_eines_DBs_vor_dem_Punkt() As String
            Get
                Return ResourceManager.GetString("Fehlende_Angabe_eines_DBs_vor_dem_Punkt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehlende_Angabe_eines_Wertes_vor_dem_Punkt() As String
            Get
                Return ResourceManager.GetString("Fehlende_Angabe_eines_Wertes_vor_dem_Punkt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehlende_Angabe_von_Bit_Angabe_nach_Punkt_fehlt() As String
            Get
                Return ResourceManager.GetString("Fehlende_Angabe_von_Bit_Angabe_nach_Punkt_fehlt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehlende_Angabe_von_Bit_Punkt_fehlt() As String
            Get
                Return ResourceManager.GetString("Fehlende_Angabe_von_Bit_Punkt_fehlt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehlende_Angabe_von_DB() As String
            Get
                Return ResourceManager.GetString("Fehlende_Angabe_von_DB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehlende_Angabe_von_DB_Angabe_nach_Komma_fehlt() As String
            Get
                Return ResourceManager.GetString("Fehlende_Angabe_von_DB_Angabe_nach_Komma_fehlt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehlende_Angabe_von_Komma_bei_DB() As String
            Get
                Return ResourceManager.GetString("Fehlende_Angabe_von_Komma_bei_DB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehlende_Angabe_von_Punkt_bei_DB() As String
            Get
                Return ResourceManager.GetString("Fehlende_Angabe_von_Punkt_bei_DB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehler_bei_Initalisierung() As String
            Get
                Return ResourceManager.GetString("Fehler_bei_Initalisierung", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehler_beim_Auslesen_von_MB0() As String
            Get
                Return ResourceManager.GetString("Fehler_beim_Auslesen_von_MB0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehler_in_Adresse() As String
            Get
                Return ResourceManager.GetString("Fehler_in_Adresse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Fehlercode() As String
            Get
                Return ResourceManager.GetString("Fehlercode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Format_nicht_als_Bytes_angegeben() As String
            Get
                Return ResourceManager.GetString("Format_nicht_als_Bytes_angegeben", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Format_nicht_als_String_angegeben() As String
            Get
                Return ResourceManager.GetString("Format_nicht_als_String_angegeben", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Geben_Sie_die_IP_Adresse_und_oder_die_MP_Adresse_an() As String
            Get
                Return ResourceManager.GetString("Geben_Sie_die_IP_Adresse_und_oder_die_MP_Adresse_an", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Gerade_Byteadresse_erforderlich() As String
            Get
                Return ResourceManager.GetString("Gerade_Byteadresse_erforderlich", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IP_Adresse() As String
            Get
                Return ResourceManager.GetString("IP_Adresse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ISO_ueber_TCP() As String
            Get
                Return ResourceManager.GetString("ISO_ueber_TCP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ISO_ueber_TCP_CP243() As String
            Get
                Return ResourceManager.GetString("ISO_ueber_TCP_CP243", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Interface_IF1_mit_Adresse() As String
            Get
                Return ResourceManager.GetString("Interface_IF1_mit_Adresse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Keine_Bezeichnung_STRING_in_Adresse() As String
            Get
                Return ResourceManager.GetString("Keine_Bezeichnung_STRING_in_Adresse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Keine_Bezeichnung_size_in_Adresse() As String
            Get
                Return ResourceManager.GetString("Keine_Bezeichnung_size_in_Adresse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Keine_Verbindung_mit_dieser_Konfiguration() As String
            Get
                Return ResourceManager.GetString("Keine_Verbindung_mit_dieser_Konfiguration", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Keine_passende_Konfiguration_gefunden() As String
            Get
                Return ResourceManager.GetString("Keine_passende_Konfiguration_gefunden", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Keinen_offenen_Port_gefunden() As String
            Get
                Return ResourceManager.GetString("Keinen_offenen_Port_gefunden", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MPI_Protokoll() As String
            Get
                Return ResourceManager.GetString("MPI_Protokoll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MPI_Protokoll_mit_NetLinkPro() As String
            Get
                Return ResourceManager.GetString("MPI_Protokoll_mit_NetLinkPro", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NetLinkPro_Adapter_gefunden() As String
            Get
                Return ResourceManager.GetString("NetLinkPro_Adapter_gefunden", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PPI_Protokoll() As String
            Get
                Return ResourceManager.GetString("PPI_Protokoll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Parameter_wurden_konfiguriert() As String
            Get
                Return ResourceManager.GetString("Parameter_wurden_konfiguriert", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Ping_zu_Adresse() As String
            Get
                Return ResourceManager.GetString("Ping_zu_Adresse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Port() As String
            Get
                Return ResourceManager.GetString("Port", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Pruefen_Sie_andere_MPI_Einstellungen() As String
            Get
                Return ResourceManager.GetString("Pruefen_Sie_andere_MPI_Einstellungen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Rack() As String
            Get
                Return ResourceManager.GetString("Rack", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property S7_Online() As String
            Get
                Return ResourceManager.GetString("S7_Online", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Schnittstelle_wieder_freigeben() As String
            Get
                Return ResourceManager.GetString("Schnittstelle_wieder_freigeben", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Steckplatz() As String
            Get
                Return ResourceManager.GetString("Steckplatz", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Typ_der_Adresse_ist_ungueltig() As String
            Get
                Return ResourceManager.GetString("Typ_der_Adresse_ist_ungueltig", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Unerlaubter_Punkt() As String
            Get
                Return ResourceManager.GetString("Unerlaubter_Punkt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Ungueltige_Bit_Nummer() As String
            Get
                Return ResourceManager.GetString("Ungueltige_Bit_Nummer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Ungueltige_Byte_Nummer() As String
            Get
                Return ResourceManager.GetString("Ungueltige_Byte_Nummer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Ungueltige_DB_Nummer() As String
            Get
                Return ResourceManager.GetString("Ungueltige_DB_Nummer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Ungueltige_IP_Adresse() As String
            Get
                Return ResourceManager.GetString("Ungueltige_IP_Adresse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_erfolgreich_getestet() As String
            Get
                Return ResourceManager.GetString("Verbindung_erfolgreich_getestet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_ueber_NetLinkPro_Adapter_suchen() As String
            Get
                Return ResourceManager.GetString("Verbindung_ueber_NetLinkPro_Adapter_suchen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_ueber_S7_Online() As String
            Get
                Return ResourceManager.GetString("Verbindung_ueber_S7_Online", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_ueber_TCP_IP_mit_Adresse() As String
            Get
                Return ResourceManager.GetString("Verbindung_ueber_TCP_IP_mit_Adresse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_wird_getestet() As String
            Get
                Return ResourceManager.GetString("Verbindung_wird_getestet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_zu_s7onlinx_dll_schliessen() As String
            Get
                Return ResourceManager.GetString("Verbindung_zu_s7onlinx_dll_schliessen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_zur_SPS_beenden() As String
            Get
                Return ResourceManager.GetString("Verbindung_zur_SPS_beenden", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_zur_SPS_herstellen() As String
            Get
                Return ResourceManager.GetString("Verbindung_zur_SPS_herstellen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_zur_SPS_konnte_hergestellt_werden() As String
            Get
                Return ResourceManager.GetString("Verbindung_zur_SPS_konnte_hergestellt_werden", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_zur_SPS_konnte_nicht_hergestellt_werden() As String
            Get
                Return ResourceManager.GetString("Verbindung_zur_SPS_konnte_nicht_hergestellt_werden", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_zur_SPS_mit_Adresse() As String
            Get
                Return ResourceManager.GetString("Verbindung_zur_SPS_mit_Adresse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Verbindung_zur_SPS_nach_kurzzeitigem_Unterbruch_wieder_hergestellt() As String
            Get
                Return ResourceManager.GetString("Verbindung_zur_SPS_nach_kurzzeitigem_Unterbruch_wieder_hergestellt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wert_von_Bit_muss_zwischen_0_und_7_sein() As String
            Get
                Return ResourceManager.GetString("Wert_von_Bit_muss_zwischen_0_und_7_sein", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property aber_keine_Verbindung_moeglich() As String
            Get
                Return ResourceManager.GetString("aber_keine_Verbindung_moeglich", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property herstellen() As String
            Get
                Return ResourceManager.GetString("herstellen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property konnte_erreicht_werden() As String
            Get
                Return ResourceManager.GetString("konnte_erreicht_werden", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property konnte_nicht_erreicht_werden() As String
            Get
                Return ResourceManager.GetString("konnte_nicht_erreicht_werden", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property und_versuchen_Sie_es_erneut() As String
            Get
                Return ResourceManager.GetString("und_versuchen_Sie_es_erneut", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
