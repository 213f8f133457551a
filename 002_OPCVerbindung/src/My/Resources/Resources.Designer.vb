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

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("OPCVerbindung.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Die URL des OPC UA Servers ist fehlerhaft!.
        '''</summary>
        Friend ReadOnly Property Die_URL_des_OPC_UA_Servers_ist_fehlerhaft() As String
            Get
                Return ResourceManager.GetString("Die_URL_des_OPC_UA_Servers_ist_fehlerhaft", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fehler.
        '''</summary>
        Friend ReadOnly Property Fehler() As String
            Get
                Return ResourceManager.GetString("Fehler", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fehler beim Trennen der Verbindung zum OPC Server. Error:.
        '''</summary>
        Friend ReadOnly Property Fehler_beim_Trennen_der_Verbindung_zum_OPC_Server() As String
            Get
                Return ResourceManager.GetString("Fehler_beim_Trennen_der_Verbindung_zum_OPC_Server", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to konnte nicht hergestellt werden!.
        '''</summary>
        Friend ReadOnly Property konnte_nicht_hergestellt_werden() As String
            Get
                Return ResourceManager.GetString("konnte_nicht_hergestellt_werden", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Nach einer Neuistallation muss zuerst ein Zertifikat erzeugt werden!.
        '''</summary>
        Friend ReadOnly Property Nach_einer_Neuistallation_muss_zuerst_ein_Zertifikat_erzeugt_werden() As String
            Get
                Return ResourceManager.GetString("Nach_einer_Neuistallation_muss_zuerst_ein_Zertifikat_erzeugt_werden", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Namespace konnte nicht ausgelesen werden.
        '''</summary>
        Friend ReadOnly Property Namespace_konnte_nicht_ausgelesen_werden() As String
            Get
                Return ResourceManager.GetString("Namespace_konnte_nicht_ausgelesen_werden", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Neues Zertifikat für diese Anwendung erzeugen.
        '''</summary>
        Friend ReadOnly Property Neues_Zertifikat_fuer_diese_Anwendung_erzeugen() As String
            Get
                Return ResourceManager.GetString("Neues_Zertifikat_fuer_diese_Anwendung_erzeugen", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to OPC Gruppe konnte nicht hinzugefügt werden.
        '''</summary>
        Friend ReadOnly Property OPC_Gruppe_konnte_nicht_hinzugefuegt_werden() As String
            Get
                Return ResourceManager.GetString("OPC_Gruppe_konnte_nicht_hinzugefuegt_werden", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to OPC Item konnte nicht entfernt werden.
        '''</summary>
        Friend ReadOnly Property OPC_Item_konnte_nicht_entfernt_werden() As String
            Get
                Return ResourceManager.GetString("OPC_Item_konnte_nicht_entfernt_werden", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to OPC Item konnte nicht hinzugefügt werden.
        '''</summary>
        Friend ReadOnly Property OPC_Item_konnte_nicht_hinzugefuegt_werden() As String
            Get
                Return ResourceManager.GetString("OPC_Item_konnte_nicht_hinzugefuegt_werden", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Verbindung zu OPC-UA-Server .
        '''</summary>
        Friend ReadOnly Property Verbindung_zu_OPC_UA_Server() As String
            Get
                Return ResourceManager.GetString("Verbindung_zu_OPC_UA_Server", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Zertifikat konnte nicht angelegt werden.
        '''</summary>
        Friend ReadOnly Property Zertifikat_konnte_nicht_angelegt_werden() As String
            Get
                Return ResourceManager.GetString("Zertifikat_konnte_nicht_angelegt_werden", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Zertifikat konnte nicht gefunden werden.
        '''</summary>
        Friend ReadOnly Property Zertifikat_konnte_nicht_gefunden_werden() As String
            Get
                Return ResourceManager.GetString("Zertifikat_konnte_nicht_gefunden_werden", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Zertifikat wurde angelegt.
        '''</summary>
        Friend ReadOnly Property Zertifikat_wurde_angelegt() As String
            Get
                Return ResourceManager.GetString("Zertifikat_wurde_angelegt", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
