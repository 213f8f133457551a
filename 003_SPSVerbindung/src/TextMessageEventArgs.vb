''' <summary>
''' Carries a text message and its category as event data; the category is Message when the
''' constructor gets none.
''' </summary>
Public Class TextMessageEventArgs
    Inherits EventArgs

    Public message As String  'Eine Nachricht
    Public typ As Messagetyp

    Public Enum Messagetyp
        Message
        Warning
        ''' <summary>
        ''' Brackets allow the Visual Basic keyword Error as a member name.
        ''' </summary>
        [Error]
        Debug
    End Enum

    Sub New(ByVal message As String, Optional ByVal typ As Messagetyp = Messagetyp.Message)
        Me.message = message
        Me.typ = typ
    End Sub
End Class
