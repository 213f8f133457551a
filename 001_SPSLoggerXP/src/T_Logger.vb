Partial Public Class T_Logger
    Public Property Adresse() As String
    Public Property Datum() As Date
    ''' <summary>
    ''' Wert is nullable, so a row can be stored without a reading.
    ''' </summary>
    Public Property Wert() As Nullable(Of Single)

End Class
