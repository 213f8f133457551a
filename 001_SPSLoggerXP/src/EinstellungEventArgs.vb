' Event data that carries one XElement, stored in the public Parent field.
Imports System.Xml.Linq

Public Class EinstellungEventArgs
    Inherits EventArgs

    Public Parent As XElement
    Public Sub New(ByVal _Parent As XElement)
        MyBase.New()
        Parent = _Parent
    End Sub
End Class
