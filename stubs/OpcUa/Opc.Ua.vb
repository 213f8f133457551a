' Stand-in for the OPC UA .NET SDK (Opc.Ua): only the members that the project calls.
Namespace Opc.Ua

    Public Class DataValue
        Public Property Value As Object

        Public Sub New()
        End Sub

        Public Sub New(ByVal value As Object)
            Me.Value = value
        End Sub
    End Class

End Namespace
