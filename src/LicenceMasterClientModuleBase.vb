' Base for the module's controls. It takes the licence key from the settings of the portal's
' psSlideRotator module and validates it through a lazily built LicenceCache, always checking for
' a non-empty key first. ApplicationPurchaseURL asks a keyless client for a download URL and
' caches it per module.
#Region " Namespaces "


Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Entities.Modules

#End Region

''' <exclude/>
Public Class LicenceMasterClientModuleBase
    Inherits PortalModuleBase

#Region "Properties"

    Private _licenceCache As LicenceCache
    Public ReadOnly Property LicenceCache() As LicenceCache
        Get
            ' Stays Nothing while no key is installed, so callers should test LicenceKeyInstalled
            ' first. The current request's host becomes the licence domain.
            If LicenceKeyInstalled AndAlso _licenceCache Is Nothing Then
                _licenceCache = New LicenceCache(LicenceKey, Request.Url.Host)
            End If
            Return _licenceCache
        End Get
    End Property

    Protected ReadOnly Property LicenceKey() As String
        Get

            Dim objModules As New ModuleController
            ' Looked up afresh on every read. The key is the "LicenceKey" setting of the module
            ' that GetModuleByDefinition returns for this portal.
            Dim definitionModuleId As Integer = objModules.GetModuleByDefinition(PortalId, "psSlideRotator").ModuleID
            Dim settings As Hashtable = objModules.GetModuleSettings(definitionModuleId)
            Dim key As String = DirectCast(settings("LicenceKey"), String)

            Return key
        End Get

    End Property

#End Region

#Region "Methods"

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)
    End Sub

    Protected Function ProductInstallationValid() As Boolean
        ' AndAlso means LicenceCache is only read once a key exists, when it can't be Nothing.
        Return LicenceKeyInstalled AndAlso LicenceCache.InstallationIsValid()
    End Function

    Protected Function LicenceKeyInstalled() As Boolean
        Return Not String.IsNullOrEmpty(LicenceKey)
    End Function

    Public Function ApplicationPurchaseURL() As String
        Dim RemoteInstallationURL As String = ""
        Try
            Dim objModules As New ModuleController
            Dim definitionModuleId As Integer = objModules.GetModuleByDefinition(PortalId, "psSlideRotator").ModuleID
            Dim settings As Hashtable = objModules.GetModuleSettings(definitionModuleId)
            Dim RemoteInstallationURLKey As String = String.Format("LicenceMasterClient:AppDownloadURL:{0}", definitionModuleId)

            Dim licensing As New Dotcom.Modules.LicenceMaster.Client.LicensingUtility(System.Reflection.Assembly.GetExecutingAssembly, "", "")
            ' The remote URL is requested before the cache is read. A cached value replaces it
            ' when present, and otherwise the fresh URL is stored for 30 days. Any exception
            ' returns the value last assigned, "" at worst.
            RemoteInstallationURL = licensing.GetApplicationDownloadUrl()

            Dim tempurl As Object = DataCache.GetCache(RemoteInstallationURLKey)
            If tempurl Is Nothing Then
                DataCache.SetCache(RemoteInstallationURLKey, RemoteInstallationURL, New TimeSpan(30, 0, 0, 0))
            Else
                RemoteInstallationURL = CType(tempurl, String)
            End If
        Catch ex As Exception

        End Try

        Return RemoteInstallationURL

    End Function

#End Region


End Class
