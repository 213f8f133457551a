''' <summary>
''' Empty class with no fields, members or behaviour of its own.
''' </summary>
Public Class ValueChangeEvent

End Class
