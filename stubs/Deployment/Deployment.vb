' Stand-in for ClickOnce deployment (System.Deployment.Application), which Mono does not have: the
' members the program calls. A program run here is never network deployed, so no update is possible.
Imports System.ComponentModel

Namespace System.Deployment.Application

    Public Class DeploymentProgressChangedEventArgs
        Inherits ProgressChangedEventArgs
        Public Sub New(ByVal progressPercentage As Integer, ByVal userState As Object)
            MyBase.New(progressPercentage, userState)
        End Sub
    End Class

    Public Class CheckForUpdateCompletedEventArgs
        Inherits AsyncCompletedEventArgs
        Public Sub New(ByVal [error] As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New([error], cancelled, userState)
        End Sub
        Public ReadOnly Property UpdateAvailable As Boolean
        Public ReadOnly Property IsUpdateRequired As Boolean
        Public ReadOnly Property MinimumRequiredVersion As Version
    End Class

    Public Class InvalidDeploymentException
        Inherits InvalidOperationException
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class ApplicationDeployment
        Public Event CheckForUpdateCompleted As EventHandler(Of CheckForUpdateCompletedEventArgs)
        Public Event CheckForUpdateProgressChanged As EventHandler(Of DeploymentProgressChangedEventArgs)
        Public Event UpdateCompleted As AsyncCompletedEventHandler
        Public Event UpdateProgressChanged As EventHandler(Of DeploymentProgressChangedEventArgs)

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Fixed at False here; the real property tells whether the program was launched through
        ''' ClickOnce.
        ''' </summary>
        Public Shared ReadOnly Property IsNetworkDeployed As Boolean
            Get
                Return False
            End Get
        End Property

        Public Shared ReadOnly Property CurrentDeployment As ApplicationDeployment
            Get
                Throw New InvalidDeploymentException("Application is not network deployed.")
            End Get
        End Property

        ''' <summary>
        ''' Empty: no check starts and no event is raised, unlike the real method.
        ''' </summary>
        Public Sub CheckForUpdateAsync()
        End Sub

        Public Sub UpdateAsync()
        End Sub
    End Class

End Namespace
