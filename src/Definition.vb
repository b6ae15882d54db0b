' Supplies shared resource-file paths built from the module's fixed folder and the localization
' settings, plus the styled warning banner shown for unlicensed installs.
#Region " Namespaces "

Imports System.Web.UI

Imports DotNetNuke.Services.Localization
#End Region

''' <exclude />
Public Class Definition

    Private Const _unlicencedBannerText As String = "<div style='border:solid 2px #CB2027;text-align:center;color:#CB2027;padding:10px;font-weight:bold;background-color: #EEEEEE;'>{0}</div>"
    Private Const _defaultBannerWarning As String = "This is a trial version of jQuery psSlideShow. To remove this banner, please install and register a licence key. Licences are obtainable from <a href='http://www.vendor.example' target='_new'>http://www.vendor.example</a>."

#Region "Properties"

    Public Shared ReadOnly Property SharedResources() As String
        Get
            ' Prefixing "~" makes the module folder an app-relative path, and
            ' "/SharedResources.resx" is appended after the local resource directory name.
            Return "~" & PathOfModule & Localization.LocalResourceDirectory & "/SharedResources.resx"
        End Get
    End Property

    Public Shared ReadOnly Property AppSharedResources() As String
        Get
            Return Localization.SharedResourceFile
        End Get
    End Property

    Public Shared ReadOnly Property UnlicencedBannerText() As String
        Get
            ' Places the fixed warning text into the {0} slot of the bordered div.
            Return String.Format(_unlicencedBannerText, _defaultBannerWarning)
        End Get

    End Property


#End Region

#Region "Constants"

    Public Const PathOfModule As String = "/DesktopModules/psSlideRotator/"

#End Region

End Class
