' Stand-in for the licence server's client library. The licence server can't be reached here,
' so this client always refuses: no installation is valid, and it hands out no URLs.
Namespace Dotcom.Modules.LicenceMaster.Client

    Public Class InstallationService

        Public Enum InstallationStatus
            Invalid
            Valid
        End Enum

    End Class

    Public Class LicensingUtility

        Public Sub New(ByVal assembly As System.Reflection.Assembly, ByVal licenceKey As String, ByVal domain As String)
        End Sub

        Public ReadOnly Property InstallationIsValid() As Boolean
            Get
                Return GetInstallationStatus() = InstallationService.InstallationStatus.Valid
            End Get
        End Property

        Public Function GetInstallationStatus() As InstallationService.InstallationStatus
            Return InstallationService.InstallationStatus.Invalid
        End Function

        Public Function GetApplicationRegistrationUrl() As String
            Return ""
        End Function

        Public Function GetApplicationDownloadUrl() As String
            Return ""
        End Function

    End Class

End Namespace
