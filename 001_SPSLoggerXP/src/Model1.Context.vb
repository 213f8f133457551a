' Entity Framework context that connects through the configured connection named ModelSPSCon1,
' exposes T_Logger rows, and throws rather than building a code-first model.
Option Strict On
Option Explicit On

Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure

Partial Public Class ModelSPSCon1
    Inherits DbContext

    Public Sub New()
        MyBase.New("name=ModelSPSCon1")
    End Sub

    Protected Overrides Sub OnModelCreating(modelBuilder As DbModelBuilder)
        Throw New UnintentionalCodeFirstException()
    End Sub

    Public Overridable Property T_Logger() As DbSet(Of T_Logger)

End Class
