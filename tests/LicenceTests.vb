Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Entities.Modules
Imports Xunit

' Licence calls against the stand-in licence server, which always refuses.
Public Class LicenceTests

    ''' <summary>
    ''' Checks how the licence helpers use DNN's DataCache against a licence client that refuses
    ''' every installation and returns empty URLs. A refusal is not stored, a validity already in
    ''' the cache is used until RemoveValidityCache drops it, and a cached purchase URL is returned
    ''' instead of the fetched one. Keys join a fixed prefix with the licence key or the module id,
    ''' so each test uses its own key or removes what it set.
    ''' </summary>
    <Fact>
    Public Sub RefusedInstallationIsNotCachedAndPurchaseUrlIsEmpty()
        Dim cache As New LicenceCache("some-key", "localhost")
        Assert.False(cache.InstallationIsValid())
        Assert.Null(DataCache.GetCache("LicenceMasterClient:InstallationValid:some-key"))

        Dim control As New LicenceMasterClientModuleBase With {.ModuleConfiguration = New ModuleInfo With {.ModuleID = 1, .PortalID = 0}}
        Assert.Equal("", control.ApplicationPurchaseURL())
        ' The empty purchase URL is expected in the cache, unlike the refused validity.
        Assert.Equal("", DataCache.GetCache("LicenceMasterClient:AppDownloadURL:1"))
    End Sub

    <Fact>
    Public Sub CachedValidityIsUsedUntilRemoved()
        Dim cache As New LicenceCache("cached-key", "localhost")
        DataCache.SetCache("LicenceMasterClient:InstallationValid:cached-key", True, TimeSpan.FromMinutes(1))
        Assert.True(cache.InstallationIsValid())
        cache.RemoveValidityCache("cached-key")
        Assert.False(cache.InstallationIsValid())
    End Sub

    <Fact>
    Public Sub CachedPurchaseUrlWinsOverTheFetchedOne()
        DataCache.SetCache("LicenceMasterClient:AppDownloadURL:1", "http://shop.example/buy", TimeSpan.FromMinutes(1))
        Dim control As New LicenceMasterClientModuleBase With {.ModuleConfiguration = New ModuleInfo With {.ModuleID = 1, .PortalID = 0}}
        Assert.Equal("http://shop.example/buy", control.ApplicationPurchaseURL())
        DataCache.RemoveCache("LicenceMasterClient:AppDownloadURL:1")
    End Sub

    <Fact>
    Public Sub InitRaisesTheInitEventOfDerivedModules()
        Dim control As New LicenceMasterClientModuleBase
        Dim raised As Boolean = False
        AddHandler control.Init, Sub(sender, e) raised = True
        ' OnInit is protected, so reflection calls it to show the module base still raises Init.
        GetType(System.Web.UI.Control).GetMethod("OnInit", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
        Assert.True(raised)
    End Sub

End Class
