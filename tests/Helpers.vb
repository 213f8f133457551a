Imports System.Reflection
Imports SPSLoggerXP

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Helpers
    ''' <summary>
    ''' Waits until the condition holds or a generous deadline has passed (polling, no timing).
    ''' </summary>
    Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        For i As Integer = 1 To 600
            Application.DoEvents()
            If condition() Then Return True
            Threading.Thread.Sleep(50)
        Next
        Return condition()
    End Function

    Function Res(ByVal assemblyType As Type, ByVal name As String) As String
        Return New Resources.ResourceManager(assemblyType.Assembly.GetName().Name & ".Resources", assemblyType.Assembly).GetString(name)
    End Function

    Function SPSText(ByVal name As String) As String
        Return Res(GetType(SPSClient), name)
    End Function

    Function PlcSettings(ByVal port As Integer, ByVal slot As Integer) As DialogEinstellungenSPS
        Dim dlg As New DialogEinstellungenSPS
        dlg.p_nSPSProtokoll = libnodave.daveProtoISOTCP
        dlg.p_strSPSIpAdress = "127.0.0.1"
        dlg.p_nSPSPort = port
        dlg.p_nSPSRack = 0
        dlg.p_nSPSSlot = slot
        dlg.p_nSPSTimeout = 5000000
        dlg.p_nSPSIntervall = 20
        dlg.p_nMpiSpeed = libnodave.daveSpeed187k
        Return dlg
    End Function

    ''' <summary>
    ''' Calls a method or reads a field of the program that is not public.
    ''' </summary>
    Function CallPrivate(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function

    Function PrivateField(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    Sub SetPrivateField(ByVal target As Object, ByVal name As String, ByVal value As Object)
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    ''' <summary>
    ''' The main window as the program shows it after the first start, with no recent file, loading
    ''' the given configuration file.
    ''' </summary>
    Function ShowLogger(Optional ByVal file As String = "") As FormLogger
        SPSLoggerXP.My.Settings.ErsterStart = False
        SPSLoggerXP.My.Settings.RecentFiles = Nothing
        Dim form As New FormLogger With {.m_ConfigFileName = file}
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Closes the main window without the save question.
    ''' </summary>
    Sub CloseLogger(ByVal form As FormLogger)
        SetPrivateField(form, "m_bSaveNeed", False)
        form.Close()
        form.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the action and answers each modal window it opens (message box, dialog) with result,
    ''' after handing it to edit when given; returns their titles in order.
    ''' </summary>
    Function Answering(ByVal result As DialogResult, ByVal action As Action, Optional ByVal edit As Action(Of Form) = Nothing) As List(Of String)
        Dim titles As New List(Of String)
        Using timer As New Timer With {.Interval = 20}
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                           If f.Modal AndAlso f.Visible Then
                                               titles.Add(f.Text)
                                               If edit IsNot Nothing Then edit(f)
                                               f.DialogResult = result
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return titles
    End Function

    ''' <summary>
    ''' A new file name in the temporary folder.
    ''' </summary>
    Function TempFile(ByVal prefix As String, ByVal extension As String) As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), prefix & Guid.NewGuid().ToString("N") & extension)
    End Function

    ''' <summary>
    ''' The recorded rows, oldest first; ClearRows empties the table.
    ''' </summary>
    Function Rows() As List(Of T_Logger)
        Using con As New ModelSPSCon1
            Return con.T_Logger.OrderBy(Function(r) r.Datum).ThenBy(Function(r) r.Adresse).ToList()
        End Using
    End Function

    Sub AddRows(ParamArray rows() As T_Logger)
        Using con As New ModelSPSCon1
            con.T_Logger.AddRange(rows)
            con.SaveChanges()
        End Using
    End Sub

    Function Row(ByVal adresse As String, ByVal datum As Date, ByVal wert As Single?) As T_Logger
        Return New T_Logger With {.Adresse = adresse, .Datum = datum, .Wert = wert}
    End Function

    Sub ClearRows()
        Using con As New ModelSPSCon1
            con.T_Logger.RemoveRange(con.T_Logger)
            con.SaveChanges()
        End Using
    End Sub
End Module
