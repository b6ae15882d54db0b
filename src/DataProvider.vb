' Defines the storage operations for slide records and holds one shared concrete provider. The
' shared constructor runs CreateProvider once, before the type is first used, asking the
' DotNetNuke reflection helper to build the configured "data" provider for the given namespace;
' Instance only hands back that stored object. Callers such as the slide controller reach storage
' solely through Instance and the abstract members below.
Imports System
Imports System.Web
Imports System.Web.Caching
Imports System.Data
Imports System.Data.sqlClient
Imports DotNetNuke
Imports DotNetNuke.Framework
Imports DotNetNuke.Common
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Services.Exceptions

Public MustInherit Class DataProvider

#Region " Shared/Static Methods "

    ''' <summary>
    ''' Written only by CreateProvider; if the reflection helper returns Nothing, Instance returns
    ''' Nothing too.
    ''' </summary>
    Private Shared objProvider As DataProvider = Nothing

    ' return the provider
    Public Shared Shadows Function Instance() As DataProvider

        Return objProvider

    End Function

    Private Shared Sub CreateProvider()

        objProvider = CType(Framework.Reflection.CreateObject("data", "GaldeNo.Modules.psSlideRotator", ""), DataProvider)

    End Sub

    Shared Sub New()

        CreateProvider()

    End Sub

#End Region

#Region " Abstract methods "

    ''' <summary>
    ''' ContentType narrows the rows returned; the controller's export passes 0.
    ''' </summary>
    Public MustOverride Function GetpsSlideRotators(ByVal ModuleId As Integer, ByVal ContentType As Integer) As IDataReader
    Public MustOverride Function GetpsSlideRotator(ByVal ModuleId As Integer, ByVal ItemId As Integer) As IDataReader
    Public MustOverride Sub AddpsSlideRotator(ByVal ModuleId As Integer, ByVal FileURL As String, ByVal Title As String, ByVal AltText As String, ByVal HTML As String, ByVal Order As Integer, ByVal LinkURL As String, ByVal LinkType As String, ByVal ContentType As Integer, ByVal UserId As Integer, ByVal ThumbFileURL As String, ByVal ButtonFileURL As String, ByVal ButtonOnFileURL As String, ByVal ButtonHexColour As String, ByVal ButtonOnHexColour As String, ByVal ButtonTextHexColour As String, ByVal ButtonTextOnHexColour As String)
    ''' <summary>
    ''' Argument order differs from AddpsSlideRotator: ItemId follows ModuleId, and Order comes
    ''' before Title.
    ''' </summary>
    Public MustOverride Sub UpdatepsSlideRotator(ByVal ModuleId As Integer, ByVal ItemId As Integer, ByVal FileURL As String, ByVal Order As Integer, ByVal Title As String, ByVal AltText As String, ByVal HTML As String, ByVal LinkURL As String, ByVal LinkType As String, ByVal ContentType As Integer, ByVal UserId As Integer, ByVal ThumbFileURL As String, ByVal ButtonFileURL As String, ByVal ButtonOnFileURL As String, ByVal ButtonHexColour As String, ByVal ButtonOnHexColour As String, ByVal ButtonTextHexColour As String, ByVal ButtonTextOnHexColour As String)
    Public MustOverride Sub DeletepsSlideRotator(ByVal ModuleId As Integer, ByVal ItemId As Integer)

#End Region

End Class
