' Checks one licence key for one host through the licensing client, and caches positive validity
' answers in the DotNetNuke data cache. The constructor stores the key and domain, and the
' LicensingUtility property builds the client from them on first use. InstallationIsValid reads
' the cache before asking the client, RemoveValidityCache clears that entry, and the other methods
' pass straight through.
Imports DotNetNuke.Common.Utilities

''' <exclude />
Public Class LicenceCache

#Region "Fields"

    Private _licensingUtility As Dotcom.Modules.LicenceMaster.Client.LicensingUtility

#End Region

#Region "Properties"

    Public Property LicensingUtility() As Dotcom.Modules.LicenceMaster.Client.LicensingUtility
        Get
            If _licensingUtility Is Nothing Then
                ' Created once per instance, and key and domain are read at that moment, so
                ' changing _licenceKey later doesn't reach the client.
                _licensingUtility = New Dotcom.Modules.LicenceMaster.Client.LicensingUtility(System.Reflection.Assembly.GetExecutingAssembly, _licenceKey, _domain)
            End If
            Return _licensingUtility
        End Get
        Set(ByVal value As Dotcom.Modules.LicenceMaster.Client.LicensingUtility)

        End Set
    End Property

    Public _licenceKey As String
    Private _domain As String

#End Region

#Region "Constructor"

    Public Sub New(ByVal licenceKey As String, ByVal domain As String)
        _licenceKey = licenceKey
        _domain = domain
    End Sub

#End Region

#Region "Methods"

    Public Function InstallationIsValid() As Boolean
        ' This key must match the one RemoveValidityCache builds, or the removal has no effect.
        Dim cacheKey As String = String.Format("LicenceMasterClient:InstallationValid:{0}", _licenceKey)
        Dim _isValid As Boolean = False

        Dim tempValid As Object = DataCache.GetCache(cacheKey)
        If tempValid Is Nothing Then
            _isValid = LicensingUtility.InstallationIsValid
            If _isValid Then
                ' Only true is cached, for 30 days; a false answer is requested again on every
                ' call.
                DataCache.SetCache(cacheKey, _isValid, New TimeSpan(30, 0, 0, 0))
            End If
        Else
            _isValid = CType(tempValid, Boolean)
        End If

        Return _isValid
    End Function

    Public Function GetInstallationStatus() As Dotcom.Modules.LicenceMaster.Client.InstallationService.InstallationStatus
        Return LicensingUtility.GetInstallationStatus
    End Function

    Public Function GetApplicationRegistrationUrl() As String
        Return LicensingUtility.GetApplicationRegistrationUrl()
    End Function

    Public Function GetApplicationDownloadUrl() As String
        Return LicensingUtility.GetApplicationDownloadUrl
    End Function

    Public Sub RemoveValidityCache(ByVal licenceKey As String)
        DataCache.RemoveCache(String.Format("LicenceMasterClient:InstallationValid:{0}", licenceKey))
    End Sub

#End Region

End Class
