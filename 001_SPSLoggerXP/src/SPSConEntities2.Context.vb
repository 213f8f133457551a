' Entity Framework context that opens the database named by the "SPSConEntities2" config entry and
' exposes T_Logger rows for querying and saving.
Option Strict On
Option Explicit On

Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure

Public Class SPSConEntities2
    Inherits DbContext

    Public Sub New()
        MyBase.New("name=SPSConEntities2")
    End Sub

    Protected Overrides Sub OnModelCreating(ByVal modelBuilder As DbModelBuilder)
        ' Fails fast if Entity Framework tries building the model by code-first convention instead
        ' of from the mapping.
        Throw New UnintentionalCodeFirstException()
    End Sub

    Public Overridable Property T_Logger() As DbSet(Of T_Logger)
End Class
