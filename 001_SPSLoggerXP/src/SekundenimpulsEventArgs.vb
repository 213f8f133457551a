''' <summary>
''' Event data holding an integer Echtzeit and a Turbo flag, filled by its constructor.
''' </summary>
Public Class SekundenimpulsEventArgs
    Inherits EventArgs

    Public Echtzeit As Integer
    Public Turbo As Boolean

    Public Sub New(Echtzeit As Integer, Turbo As Boolean)

        Me.Echtzeit = Echtzeit
        Me.Turbo = Turbo

    End Sub

End Class
