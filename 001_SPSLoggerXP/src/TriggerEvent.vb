''' <summary>
''' Event data carrying the Vorlauf and Nachlauf integers that Trigger passes with its events.
''' </summary>
Public Class TriggerEvent
    Inherits System.EventArgs

    Public Vorlauf As Integer
    Public Nachlauf As Integer

    Public Sub New(_vorlauf As Integer, _nachlauf As Integer)
        Vorlauf = _vorlauf
        Nachlauf = _nachlauf
    End Sub

End Class
