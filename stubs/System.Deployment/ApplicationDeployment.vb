' Stand-in for ClickOnce's ApplicationDeployment (System.Deployment), which Mono does not have.
' It behaves as for a program that ClickOnce did not deploy: there is no current deployment.
Namespace System.Deployment.Application

    Public Class ApplicationDeployment

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property CurrentDeployment As ApplicationDeployment
            Get
                Throw New InvalidOperationException("Application identity is not set: the program was not deployed with ClickOnce.")
            End Get
        End Property

        Public ReadOnly Property CurrentVersion As Version

    End Class

End Namespace
