' Stand-in for DNN's page (Default.aspx): puts the modules of a page on it. Sign-in is not
' rebuilt: every request acts as the portal's host user.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml.Linq
Imports DotNetNuke.Common
Imports DotNetNuke.Entities.Modules
Imports DotNetNuke.Entities.Modules.Actions
Imports DotNetNuke.Entities.Portals

Namespace DotNetNuke.Framework

    ''' <summary>
    ''' Default.aspx?tabid=T shows each module of page T with its View control and its action links;
    ''' with mid=M and ctl=KEY it shows module M's control of that key in the module's manifest,
    ''' or, for Export and Import, the host's pages that hand the module's XML to and from the
    ''' manifest's business controller.
    ''' </summary>
    Public Class DefaultPage
        Inherits Page

        Private Const HostUserId As Integer = 1

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            MyBase.OnInit(e)
            Dim tabId As Integer = CInt(Request.QueryString("tabid"))
            Context.Items("PortalSettings") = New PortalSettings(0, tabId, HostUserId)
            Dim pane As Control = FindControl("ContentPane")
            Dim controlKey As String = If(Request.QueryString("ctl"), "")
            For Each objModule As ModuleInfo In New ModuleController().GetTabModules(tabId)
                If controlKey = "" Then
                    AddModuleControl(pane, objModule, "")
                ElseIf CStr(objModule.ModuleID) = Request.QueryString("mid") Then
                    If controlKey = "Export" OrElse controlKey = "Import" Then
                        AddPortablePage(pane, objModule, controlKey)
                    Else
                        AddModuleControl(pane, objModule, controlKey)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Renders without indentation: Mono's writer indents the text of a multi-line text box, so
        ''' every post of the form would add a tab to it.
        ''' </summary>
        Protected Overrides Function CreateHtmlTextWriter(ByVal tw As IO.TextWriter) As HtmlTextWriter
            Return New HtmlTextWriter(tw, "")
        End Function

        ''' <summary>
        ''' Keeps a module's redirect when an error follows it, as on DNN's host, where the redirect ends
        ''' the request: at times Mono does not raise the redirect's abort again after a Catch.
        ''' </summary>
        Protected Overrides Sub OnError(ByVal e As EventArgs)
            If Response.IsRequestBeingRedirected Then
                Server.ClearError()
            Else
                MyBase.OnError(e)
            End If
        End Sub

        Private Function Manifest(ByVal objModule As ModuleInfo) As XDocument
            Return XDocument.Load(Server.MapPath("~/DesktopModules/" & objModule.FolderName & "/" & objModule.FolderName & ".dnn"))
        End Function

        Private Sub AddModuleControl(ByVal pane As Control, ByVal objModule As ModuleInfo, ByVal controlKey As String)
            Dim src As String = (From c In Manifest(objModule).Descendants("moduleControl") Where c.Element("controlKey").Value = controlKey Select c.Element("controlSrc").Value).First()
            Dim container As New Panel With {.CssClass = "DnnModule"}
            pane.Controls.Add(container)
            container.Controls.Add(New LiteralControl("<h2 class=""Head"">" & HttpUtility.HtmlEncode(objModule.ModuleTitle) & "</h2>"))
            Dim moduleControl As PortalModuleBase = CType(LoadControl("~/" & src), PortalModuleBase)
            moduleControl.ID = "ctr" & objModule.ModuleID
            moduleControl.ModuleConfiguration = objModule
            container.Controls.Add(moduleControl)
            AddHandler PreRenderComplete, Sub(sender As Object, args As EventArgs) LocalizeControls(moduleControl, moduleControl.LocalResourceFile)
            Dim actionable As IActionable = TryCast(moduleControl, IActionable)
            If controlKey = "" AndAlso actionable IsNot Nothing Then
                For Each action As ModuleAction In actionable.ModuleActions.FindAll(Function(a) a.Visible)
                    container.Controls.Add(New HyperLink With {.NavigateUrl = action.Url, .Text = action.Title, .CssClass = "dnnModuleAction"})
                Next
            End If
        End Sub

        ''' <summary>
        ''' Gives each control with a resourcekey attribute, and each field label without text (by its
        ''' ID), its text from the module's resource file.
        ''' </summary>
        Private Shared Sub LocalizeControls(ByVal parent As Control, ByVal resourceFile As String)
            For Each child As Control In parent.Controls
                Dim attributes As IAttributeAccessor = TryCast(child, IAttributeAccessor)
                Dim key As String = If(attributes Is Nothing, Nothing, attributes.GetAttribute("resourcekey"))
                Dim label As UI.UserControls.LabelControl = TryCast(child, UI.UserControls.LabelControl)
                If key = "" AndAlso label IsNot Nothing AndAlso label.Text = "" Then key = label.ID
                If key <> "" Then
                    Dim text As String = Services.Localization.Localization.GetString(key, resourceFile)
                    If TypeOf child Is IButtonControl Then CType(child, IButtonControl).Text = text
                    If TypeOf child Is ITextControl Then CType(child, ITextControl).Text = text
                    If TypeOf child Is ImageButton Then CType(child, ImageButton).ToolTip = text
                End If
                LocalizeControls(child, resourceFile)
            Next
        End Sub

        Private Sub AddPortablePage(ByVal pane As Control, ByVal objModule As ModuleInfo, ByVal controlKey As String)
            Dim document As XDocument = Manifest(objModule)
            Dim controllerClass As String = document.Descendants("businessControllerClass").First().Value
            Dim version As String = document.Descendants("package").First().Attribute("version").Value
            Dim controller As IPortable = CType(Activator.CreateInstance(Type.GetType(controllerClass, True)), IPortable)
            Dim content As New TextBox With {.ID = "content", .TextMode = TextBoxMode.MultiLine, .Rows = 20, .Columns = 100}
            pane.Controls.Add(content)
            If controlKey = "Export" Then
                content.Text = controller.ExportModule(objModule.ModuleID)
            Else
                Dim cmdImport As New Button With {.ID = "cmdImport", .Text = "Import"}
                AddHandler cmdImport.Click, Sub(sender As Object, args As EventArgs)
                                                controller.ImportModule(objModule.ModuleID, content.Text, version, HostUserId)
                                                Response.Redirect(Globals.NavigateURL(objModule.TabID), False)
                                            End Sub
                pane.Controls.Add(cmdImport)
            End If
        End Sub

    End Class

End Namespace
