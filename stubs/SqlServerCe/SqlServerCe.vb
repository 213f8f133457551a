' Stand-in for SQL Server Compact (System.Data.SqlServerCe), which is not to be had here: the
' connection and command members the program calls, handing on to System.Data.SQLite on the same
' database file as Entity Framework.
Imports System.Data.SQLite

Namespace System.Data.SqlServerCe

    Public Class SqlCeConnection
        Implements IDisposable

        Friend ReadOnly Inner As SQLiteConnection

        Public Sub New(ByVal connectionString As String)
            Inner = New SQLiteConnection(connectionString)
        End Sub

        Public Sub Open()
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

    Public Class SqlCeParameter
        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    Public Class SqlCeParameterCollection
        Inherits Collections.ObjectModel.KeyedCollection(Of String, SqlCeParameter)

        Protected Overrides Function GetKeyForItem(ByVal item As SqlCeParameter) As String
            Return item.ParameterName
        End Function

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As SqlCeParameter
            Dim p As New SqlCeParameter With {.ParameterName = parameterName, .Value = value}
            Add(p)
            Return p
        End Function
    End Class

    Public Class SqlCeCommand
        Implements IDisposable

        Private ReadOnly m_command As SQLiteCommand
        Public ReadOnly Property Parameters As New SqlCeParameterCollection

        Public Sub New(ByVal commandText As String, ByVal connection As SqlCeConnection)
            m_command = New SQLiteCommand(commandText, connection.Inner)
        End Sub

        ''' <summary>
        ''' Each parameter binds by the type of the value it holds now.
        ''' </summary>
        Public Function ExecuteNonQuery() As Integer
            m_command.Parameters.Clear()
            For Each p As SqlCeParameter In Parameters
                m_command.Parameters.AddWithValue(p.ParameterName, p.Value)
            Next
            Return m_command.ExecuteNonQuery()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            m_command.Dispose()
        End Sub
    End Class

End Namespace
