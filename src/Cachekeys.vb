''' <exclude />
Public Class CacheKeys

#Region "Constants"

    ''' <summary>
    ''' Filled by String.Format; LicenceCache repeats this text inline, so the two must change
    ''' together.
    ''' </summary>
    Public Const InstallationValid As String = "LicenceMasterClient:InstallationValid:{0}"
    Public Const AppDownloadURL As String = "LicenceMasterClient:AppDownloadURL:{0}"
    Public Const AppLicenceKey As String = "LicenceMasterClient:AppLicenceKey:{0}"

#End Region

End Class
