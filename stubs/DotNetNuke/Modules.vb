' Stand-in for DotNetNuke's module framework: the base class of module controls, module records
' and settings from the stand-in DNN tables, the optional module interfaces and module actions.
Imports System.Web.UI
Imports DotNetNuke.Common
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Entities.Modules.Actions
Imports DotNetNuke.Entities.Portals
Imports DotNetNuke.Framework.Providers
Imports DotNetNuke.Security
Imports Microsoft.ApplicationBlocks.Data

Namespace DotNetNuke.Security

    Public Enum SecurityAccessLevel
        Anonymous = 1
        View = 2
        Edit = 3
        Admin = 4
        Host = 5
    End Enum

End Namespace

Namespace DotNetNuke.Entities.Portals

    ''' <summary>The portal and page of the current request, set by the host page.</summary>
    Public Class PortalSettings

        Public Sub New(ByVal portalId As Integer, ByVal activeTabId As Integer, ByVal userId As Integer)
            Me.PortalId = portalId
            Me.ActiveTabId = activeTabId
            Me.UserId = userId
        End Sub

        Public ReadOnly Property PortalId As Integer
        Public ReadOnly Property ActiveTabId As Integer
        Public ReadOnly Property UserId As Integer

        Public ReadOnly Property HomeDirectory() As String
            Get
                Return Globals.ApplicationPath & "/Portals/" & PortalId & "/"
            End Get
        End Property

        ''' <summary>Outside a page request: portal 0, no page, no user.</summary>
        Public Shared ReadOnly Property Current() As PortalSettings
            Get
                Dim context As System.Web.HttpContext = System.Web.HttpContext.Current
                ' Unlike DNN, which gives Nothing when no request carries settings, this stub
                ' never returns Nothing.
                If context IsNot Nothing AndAlso context.Items("PortalSettings") IsNot Nothing Then Return CType(context.Items("PortalSettings"), PortalSettings)
                Return New PortalSettings(0, Null.NullInteger, Null.NullInteger)
            End Get
        End Property

    End Class

End Namespace

Namespace DotNetNuke.Entities.Modules

    Public Interface IPortable
        Function ExportModule(ByVal ModuleID As Integer) As String
        Sub ImportModule(ByVal ModuleID As Integer, ByVal Content As String, ByVal Version As String, ByVal UserID As Integer)
    End Interface

    Public Interface IActionable
        ReadOnly Property ModuleActions() As ModuleActionCollection
    End Interface

    Public Class ModuleInfo
        Public Property ModuleID As Integer
        Public Property TabID As Integer
        Public Property PortalID As Integer
        Public Property ModuleTitle As String
        Public Property FolderName As String
    End Class

    ''' <summary>Reads modules and their settings through the stand-in DNN procedures.</summary>
    Public Class ModuleController

        Public Function GetModuleByDefinition(ByVal portalId As Integer, ByVal friendlyName As String) As ModuleInfo
            Return CType(CBO.FillObject(ExecuteReader("GetModuleByDefinition", portalId, friendlyName), GetType(ModuleInfo)), ModuleInfo)
        End Function

        Public Function GetModuleSettings(ByVal moduleId As Integer) As Hashtable
            Dim settings As New Hashtable()
            Using dr As IDataReader = ExecuteReader("GetModuleSettings", moduleId)
                While dr.Read()
                    settings(dr.GetString(0)) = If(dr.IsDBNull(1), "", dr.GetString(1))
                End While
            End Using
            Return settings
        End Function

        Friend Function GetTabModules(ByVal tabId As Integer) As List(Of ModuleInfo)
            Return CBO.FillCollection(Of ModuleInfo)(ExecuteReader("GetTabModules", tabId))
        End Function

        ''' <summary>Calls a DNN procedure, named with the data provider's owner and qualifier.</summary>
        Friend Shared Function ExecuteReader(ByVal name As String, ByVal ParamArray values() As Object) As IDataReader
            Dim configuration As ProviderConfiguration = ProviderConfiguration.GetProviderConfiguration("data")
            Dim attributes As Specialized.NameValueCollection = CType(configuration.Providers(configuration.DefaultProvider), Provider).Attributes
            Dim owner As String = attributes("databaseOwner")
            Dim qualifier As String = attributes("objectQualifier")
            If owner <> "" AndAlso Not owner.EndsWith(".") Then owner &= "."
            If qualifier <> "" AndAlso Not qualifier.EndsWith("_") Then qualifier &= "_"
            Return SqlHelper.ExecuteReader(Config.GetConnectionString(), owner & qualifier & name, values)
        End Function

    End Class

    ''' <summary>The base of a module's controls: its module record, settings, paths and URLs.</summary>
    Public Class PortalModuleBase
        Inherits UserControl

        Private _settings As Hashtable
        Private _nextActionId As Integer = 0

        Public Property ModuleConfiguration As ModuleInfo

        Public ReadOnly Property ModuleId() As Integer
            Get
                Return ModuleConfiguration.ModuleID
            End Get
        End Property

        Public ReadOnly Property TabId() As Integer
            Get
                Return ModuleConfiguration.TabID
            End Get
        End Property

        Public ReadOnly Property PortalId() As Integer
            Get
                Return ModuleConfiguration.PortalID
            End Get
        End Property

        Public ReadOnly Property UserId() As Integer
            Get
                Return PortalSettings.UserId
            End Get
        End Property

        Public ReadOnly Property PortalSettings() As PortalSettings
            Get
                Return PortalSettings.Current
            End Get
        End Property

        Public ReadOnly Property Settings() As Hashtable
            Get
                ' Holds only the module's own settings, read once for each control instance,
                ' whereas DNN's Settings also merges in the tab-module settings of the module's
                ' instance on the page.
                If _settings Is Nothing Then _settings = New ModuleController().GetModuleSettings(ModuleId)
                Return _settings
            End Get
        End Property

        ''' <summary>The folder of the control, with a trailing slash.</summary>
        Public ReadOnly Property ControlPath() As String
            Get
                Return TemplateSourceDirectory & "/"
            End Get
        End Property

        Public ReadOnly Property LocalResourceFile() As String
            Get
                Return ControlPath & Services.Localization.Localization.LocalResourceDirectory & "/" & IO.Path.GetFileName(AppRelativeVirtualPath)
            End Get
        End Property

        Public Function EditUrl(ByVal controlKey As String) As String
            Return EditUrl("", "", controlKey)
        End Function

        Public Function EditUrl(ByVal keyName As String, ByVal keyValue As String, ByVal controlKey As String) As String
            Return EditUrl(keyName, keyValue, controlKey, New String() {})
        End Function

        Public Function EditUrl(ByVal keyName As String, ByVal keyValue As String, ByVal controlKey As String, ByVal ParamArray additionalParameters() As String) As String
            Dim parameters As New List(Of String)
            parameters.Add("mid=" & ModuleId)
            If keyName <> "" AndAlso keyValue <> "" Then parameters.Add(keyName & "=" & keyValue)
            parameters.AddRange(additionalParameters)
            Return Globals.NavigateURL(TabId, If(controlKey = "", "Edit", controlKey), parameters.ToArray())
        End Function

        Public Function GetNextActionID() As Integer
            _nextActionId += 1
            Return _nextActionId
        End Function

    End Class

End Namespace

Namespace DotNetNuke.Entities.Modules.Actions

    ''' <summary>What the host page shows of an action: a link, when visible.</summary>
    Public Class ModuleAction
        Public Property Title As String
        Public Property Url As String
        Public Property Visible As Boolean
    End Class

    Public Class ModuleActionCollection
        Inherits List(Of ModuleAction)

        ''' <summary>
        ''' Only Title, Url and Visible are kept, and ID, command name, argument, icon, Secure and
        ''' NewWindow are ignored, whereas DNN stores them on the action and shows it only to users
        ''' who have the Secure access level.
        ''' </summary>
        Public Overloads Function Add(ByVal ID As Integer, ByVal Title As String, ByVal CmdName As String, ByVal CmdArg As String, ByVal Icon As String, ByVal Url As String, ByVal UseActionEvent As Boolean, ByVal Secure As SecurityAccessLevel, ByVal Visible As Boolean, ByVal NewWindow As Boolean) As ModuleAction
            Dim action As New ModuleAction With {.Title = Title, .Url = Url, .Visible = Visible}
            Add(action)
            Return action
        End Function

    End Class

End Namespace
