Imports System.Data.Common
Imports System.Data.Entity
Imports System.Data.Entity.Core.Common
Imports System.Data.Entity.Core.EntityClient
Imports System.Data.Entity.Infrastructure
Imports System.Data.SQLite
Imports System.Data.SQLite.EF6

''' <summary>
''' Entity Framework finds this configuration beside ModelSPSCon1. The SQLite library gives EF no
''' provider factory of its own, so the factories and services of the provider named in the model
''' are set here: SQLite for the store connection, EF's own factory for the EntityConnection.
''' </summary>
Public Class ModelSPSCon1Konfiguration
    Inherits DbConfiguration

    Public Sub New()
        Dim services As DbProviderServices = CType(SQLiteProviderFactory.Instance.GetService(GetType(DbProviderServices)), DbProviderServices)
        For Each strName As String In {"System.Data.SQLite", "System.Data.SQLite.EF6"}
            SetProviderFactory(strName, SQLiteFactory.Instance)
            SetProviderServices(strName, services)
        Next
        SetProviderFactoryResolver(New FactoryResolver)
    End Sub

    Private Class FactoryResolver
        Implements IDbProviderFactoryResolver

        Public Function ResolveProviderFactory(connection As DbConnection) As DbProviderFactory Implements IDbProviderFactoryResolver.ResolveProviderFactory
            If TypeOf connection Is EntityConnection Then
                Return EntityProviderFactory.Instance
            End If
            Return SQLiteFactory.Instance
        End Function
    End Class
End Class
