Imports libnodave
Imports VerbindungAllgemein

Public Class SPSGruppeDirekt
    Inherits SPSGruppe

    Sub New(ByVal client As SPSClient)
        MyBase.New(client)
    End Sub

    ''' <summary>
    ''' <para>Liest einen einzelnen Wert aus der SPS und gibt ihn zurück.</para>
    ''' </summary>
    ''' <param name="ItemID">Addresse aus der gelesen werden soll</param>
    ''' <param name="format">Format in dem Value konvertiert werden soll</param>
    ''' <remarks>Wird eine größere Liste aus der SPS gelesen sollten Sie nicht die Methode ReadValue nutzen, sondern die komplette Liste einlesen über die Funktion ReadManyValue.</remarks>
    Public Shadows Function ReadValue(ByVal ItemID As String, ByVal format As VerbindungAllgemein.DataValueV.Format) As Opc.Ua.DataValue
        ' The address is parsed before any controller access, so a malformed ItemID never reaches
        ' ReadBytes.
        Dim SPSValue As New CValueSPS
        If SPSValue.SetValueOPC(ItemID, format) = False Then
            m_SPSClient.SendError(My.Resources.Resources.Fehler_in_Adresse & " " & ItemID & " (" & SPSValue.GetLastError & ")")
            ' An empty DataValue, not Nothing, is returned here, so callers need no null check.
            Return New Opc.Ua.DataValue
        End If

        Dim result As New Opc.Ua.DataValue
        Dim err As Integer = 0
        Try
            ' A nonzero return is a libnodave error code, which daveStrerror turns into text.
            err = m_SPSClient.ReadBytes(SPSValue, result)
            If err <> 0 Then
                m_SPSClient.SendError("Error SPSGruppeDirekt ReadValue on Object " & SPSValue.ToString & ": " & daveStrerror(err))
                result = Nothing
            End If
        Catch ex As Exception
            ' Exceptions are reported, not rethrown, so callers never see them.
            m_SPSClient.SendError("Error SPSGruppeDirekt ReadValue on Object " & SPSValue.ToString & ": " & ex.Message)
            result = Nothing
        End Try

        ' A failed read is reported through SendError and returns Nothing, as the OPC group's
        ' ReadValue does.
        Return result
    End Function

    ''' <summary>
    ''' <para>Liest Werte aus der SPS Direkt aber OHNE im Puffer zuschreiben</para>
    ''' <para>Wird ein großer Bereich benötigt wird direkt aus der SPS gelesen, was aber für viele Einzelwerte sehr langsam ist!</para>
    ''' </summary>
    ''' <param name="ItemID">Addresse aus der gelesen werden soll</param>
    ''' <param name="format">Format des zu lesenden Bereichs</param>
    ''' <returns>Gelesene Bytes, Nothing bei einem Fehler</returns>
    Public Function ReadManyValue(ByVal ItemID As String, ByVal format As VerbindungAllgemein.DataValueV.Format) As Byte()
        Dim SPSValue As New CValueSPS
        If SPSValue.SetValueOPC(ItemID, format) = False Then
            m_SPSClient.SendError(My.Resources.Resources.Fehler_in_Adresse & " " & ItemID & " (" & SPSValue.GetLastError & ")")
            Return Nothing
        End If

        ' VB declares the upper bound here, so this allocates GetLenght + 1 bytes, e.g. 4 gives
        ' indices 0 to 4.
        Dim result(SPSValue.GetLenght) As Byte
        Dim err As Integer = 0
        Try
            err = m_SPSClient.ReadManyBytes(SPSValue, result)
            If err <> 0 Then
                m_SPSClient.SendError("Error SPSGruppeDirekt ReadManyValue on Object " & SPSValue.ToString & ": " & daveStrerror(err))
                ' Every failure path returns Nothing, matching the documented return value.
                Return Nothing
            End If
        Catch ex As Exception
            m_SPSClient.SendError("Error SPSGruppeDirekt ReadManyValue on Object " & SPSValue.ToString & ": " & ex.Message)
            Return Nothing
        End Try

        Return result
    End Function
End Class
