Imports Opc.Ua

''' <summary>
''' What OPCUAClient.Connect needs to build a session: the client's configuration and the endpoint
''' of a server URL.
''' </summary>
Public Module OPCUAHelpers

    Public Function CreateClientConfiguration() As ApplicationConfiguration
        Dim configuration As New ApplicationConfiguration()
        configuration.ApplicationName = "SPSLog OPC UA client"
        Return configuration
    End Function

    ''' <summary>
    ''' Only opc.tcp URLs are taken; another scheme throws.
    ''' </summary>
    Public Function CreateEndpointDescription(ByVal url As String) As EndpointDescription
        Dim uri As New Uri(url)
        If uri.Scheme <> "opc.tcp" Then Throw New ArgumentException(My.Resources.Die_URL_des_OPC_UA_Servers_ist_fehlerhaft)
        Dim endpoint As New EndpointDescription()
        endpoint.EndpointUrl = url
        Return endpoint
    End Function

End Module
