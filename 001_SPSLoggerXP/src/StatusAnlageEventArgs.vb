''' <summary>
''' Carries Status and Unterbrochen as passed. They are public fields, so handlers can change them.
''' </summary>
Public Class StatusAnlageEventArgs
    Inherits System.EventArgs

    Public Status As Boolean
    Public Unterbrochen As Boolean

    Public Sub New(Status As Boolean, Unterbrochen As Boolean)

        Me.Status = Status
        Me.Unterbrochen = Unterbrochen

    End Sub

End Class
