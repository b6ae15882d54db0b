' Renders a slide rotator for one portal module, choosing its output from the ContentType setting.
' Types 1 and 2 bind the module's items to an image repeater or an HTML repeater, and a jQuery
' cycle script is built from a script file with placeholder tokens. Types 3, 4 and 5 fill HTML
' template files from a templates folder and write the result into the psPHInter placeholder.
' Page_Load reads the module settings into class fields before any DataBind call, because the
' ItemDataBound handlers read those fields and share the intRow counter while each row is bound.
' GetFileContents supplies every template and script text.
Imports System.Collections.Generic
Imports Microsoft.ApplicationBlocks.Data
Imports DotNetNuke
Imports DotNetNuke.Common
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Entities
Imports DotNetNuke.Security
Imports DotNetNuke.Services
Imports DotNetNuke.Services.Exceptions
Imports DotNetNuke.Services.Localization
Imports DotNetNuke.Entities.Modules
Imports DotNetNuke.Entities.Modules.Actions
Imports DotNetNuke.UI
Imports DotNetNuke.UI.Utilities
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports System

''' <summary>
''' Module view control. IActionable lets the portal ask it for the entries of the module's action
''' menu through ModuleActions.
''' </summary>
Public Class ViewPSimageRotator
    Inherits LicenceMasterClientModuleBase
    Implements IActionable

    ''' <summary>
    ''' Server controls that Page_Load and the bind handlers style, show or hide. The psPHInter
    ''' placeholder receives the generated markup for template-based content types 3 to 5.
    ''' </summary>
    Protected WithEvents pnlPSImgRotCon As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents pnlPSImgRotImages As System.Web.UI.WebControls.Panel
    Protected WithEvents ImageList As System.Web.UI.WebControls.Repeater
    Protected WithEvents HTMLList As System.Web.UI.WebControls.Repeater
    Protected WithEvents InterListCon As System.Web.UI.WebControls.Panel
    Protected WithEvents psPHInter As System.Web.UI.WebControls.PlaceHolder

    Protected WithEvents pnlFlexSlider As System.Web.UI.WebControls.Panel


    Protected WithEvents psFlexSliderCon As System.Web.UI.WebControls.PlaceHolder

    ''' <summary>
    ''' Navigation strip and its three anchors. The strip is made visible only when ShowNav is true,
    ''' and the anchors' client IDs are written into the generated cycle script so the script can
    ''' find them.
    ''' </summary>
    Protected WithEvents psSSnav As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents prev As System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents pause As System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents [next] As System.Web.UI.HtmlControls.HtmlAnchor
    ''' <summary>
    ''' Page_Load and CreateCycleFullScreenContent each look this control up again with FindControl
    ''' into a local variable of the same name, and use that local.
    ''' </summary>
    Protected WithEvents pnlJSIncludes As System.Web.UI.WebControls.PlaceHolder
    ''' <summary>
    ''' Zero-based count of rows bound so far, read and incremented by both ItemDataBound handlers.
    ''' Each content type binds at most one repeater, so the count follows that repeater's rows,
    ''' with the first row at 0.
    ''' </summary>
    Private intRow As Integer = 0
    ''' <summary>
    ''' Selects the rendering mode from 1 to 5. Page_Load uses 1 when the ContentType setting
    ''' doesn't parse.
    ''' </summary>
    Private intContentType As Integer = 0

    ''' <summary>
    ''' Custom vertical overlay offset from the CustomTextOverlayPos setting. It is used only when
    ''' ShowTextOverlayPos is 4, either directly as a percentage or as a percentage of intHeight.
    ''' </summary>
    Private dblCustomTextOverlayPos As Double

    ''' <summary>
    ''' Vertical overlay offset. It is recomputed for each row in ImageList_ItemDataBound and
    ''' written with strTextOverlayVertPosUnit.
    ''' </summary>
    Private intTextOverlayPos As Int32
    Private intTextOverlayHeight As Integer
    Private intTextOverlayWidth As Integer
    Private intTextOverlayBgOpacity As Integer
    ''' <summary>
    ''' Reset to True for each row, then cleared by the position choice or by the responsive
    ''' placeholder row.
    ''' </summary>
    Private blnShowTextOverlay As Boolean = True

    Private intHeight As Integer

    ''' <summary>
    ''' Overlay placement code from 0 to 4. The Select Case in ImageList_ItemDataBound explains the
    ''' values.
    ''' </summary>
    Private intShowTextOverlayPos As Integer
    Private blnTitleLink As Boolean = False
    ''' <summary>
    ''' Number of items bound, including the responsive placeholder when one is inserted. The row
    ''' handlers use it to tell a single item from several.
    ''' </summary>
    Private intItemsCount As Integer = 0
    ''' <summary>
    ''' Cycle effect name written in place of [TRANS]. It is only read from settings for content
    ''' types 1, 2 and 5, where it defaults to fade.
    ''' </summary>
    Private strTransition As String = ""
    Private blnShowNav As Boolean = False
    Private blnSyncEffects As Boolean = True
    Private blnShowOverlayBG As Boolean = True

    ''' <summary>
    ''' Only the value 2 changes output: it right-aligns the overlay text. Any other value leaves
    ''' the default alignment.
    ''' </summary>
    Private intOverlaytextAlign As Integer = 1
    Private strTextOverlayWidthUnit As String = "px"
    Private strTextOverlayHorizPosUnit As String = "px"
    Private strTextOverlayVertPosUnit As String = "px"


    ''' <summary>
    ''' Used as the CSS property name of the horizontal offset, so the setting must hold a side name
    ''' such as left or right. For example, "right" with value 20 and unit px gives right:20px.
    ''' </summary>
    Private strTextOverlayHorizPos As String = "left"
    Private intTextOverlayHorizPosValue As Integer = 0

    ''' <summary>
    ''' Responsive mode drops the fixed pixel heights, caps the container at 100% width, inserts a
    ''' placeholder first item and hides the overlay on that first row.
    ''' </summary>
    Private blnResponsive = False


    ''' <summary>
    ''' Reads the settings, styles the container, loads the items, then either binds a repeater and
    ''' emits the cycle script (types 1 and 2) or hands the items to a template builder (types 3 to
    ''' 5). Any exception is passed to the module load exception handler.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Dim blnIncludeExtRes As Boolean = False
            Dim blnError As Boolean = False
            Dim objCSS As System.Web.UI.Control
            Dim strPathToScript As String = ""
            Dim intLoadExtRes As Integer = 0

            blnIncludeExtRes = False
            ' Any parsable LoadJQueryOption sets the include flag, but only option 2 also supplies
            ' the module's own jquery.min.js path. An unparsable option leaves the flag false and
            ' the path empty.
            If Integer.TryParse(Settings("LoadJQueryOption"), intLoadExtRes) Then
                Select Case intLoadExtRes
                    Case 0
                    Case 1
                    Case 2
                        strPathToScript = ControlPath + "scripts/jquery.min.js"
                    Case Else
                End Select
                blnIncludeExtRes = True
            End If

            IncludeFunctions.InjectjQueryLibary(Page, False, False, True, blnIncludeExtRes, strPathToScript)

            ' Page-level control into which the title hover style block is added for content type
            ' 1.
            objCSS = Page.FindControl("CSS")

            Dim objPSImgRotCont As New PSimageRotatorController

            ' A missing or non-numeric ContentType falls back to the image list, type 1.
            If Not Integer.TryParse(Settings("ContentType"), intContentType) Then
                intContentType = 1
            End If


            ' All rendering below depends on finding this panel. If it isn't found, nothing is
            ' bound or emitted.
            Dim pnlImgRot As Panel = Me.FindControl("pnlPSImgRotImages")

            If pnlImgRot IsNot Nothing Then
                Dim intWidth As Int32
                Dim strBgColour As String = "transparent"
                Dim intMarginTop As Integer
                Dim intMarginRight As Integer
                Dim intMarginBottom As Integer
                Dim intMarginLeft As Integer
                Dim strTextUnit As String = "px"

                Boolean.TryParse(Settings("Responsive"), blnResponsive)

                ' Container sizing, border, margins and background apply only to types 1, 2 and 5.
                ' Types 3 and 4 get no inline sizing here.
                Select Case intContentType
                    Case 1, 2, 5

                        strTransition = Settings("TransEffect")
                        If strTransition = "" Then
                            strTransition = "fade"
                        End If

                        ' Width defaults to 200 and its unit to px. For example, Width 80 with
                        ' SliderWidthUnit % gives width:80%.
                        If Not Int32.TryParse(Settings("Width"), intWidth) Then
                            intWidth = 200
                        End If
                        If Settings("SliderWidthUnit") <> "" Then
                            strTextUnit = Settings("SliderWidthUnit")
                        Else
                            strTextUnit = "px"
                        End If
                        ' A missing Height is recorded in blnError instead of a default value.
                        ' This suppresses the height styles below and leaves intHeight at 0 for
                        ' the overlay position arithmetic.
                        If Not (Int32.TryParse(Settings("Height"), intHeight)) Then
                            blnError = True
                        End If
                        If Not Double.TryParse(Settings("CustomTextOverlayPos"), dblCustomTextOverlayPos) Then
                            dblCustomTextOverlayPos = 0
                        End If
                        If Not Int32.TryParse(Settings("TextOverlayHeight"), intTextOverlayHeight) Then
                            intTextOverlayHeight = 0
                        End If
                        If Not Int32.TryParse(Settings("TextOverlayWidth"), intTextOverlayWidth) Then
                            intTextOverlayWidth = 0
                        End If
                        If Settings("TextOverlayWidthUnit") <> "" Then
                            strTextOverlayWidthUnit = Settings("TextOverlayWidthUnit")
                        Else
                            strTextOverlayWidthUnit = "px"
                        End If
                        If Not Integer.TryParse(Settings("ShowTextOverlayPos"), intShowTextOverlayPos) Then
                            intShowTextOverlayPos = 0
                        End If
                        If Not Boolean.TryParse(Settings("TitleLink"), blnTitleLink) Then
                            blnTitleLink = False
                        End If
                        If Not Boolean.TryParse(Settings("ShowNav"), blnShowNav) Then
                            blnShowNav = False
                        End If
                        If Not Boolean.TryParse(Settings("SyncEffects"), blnSyncEffects) Then
                            blnSyncEffects = True
                        End If

                        ' Width goes on the outer container. In responsive mode, max-width 100%
                        ' lets that container shrink below the set width.
                        pnlPSImgRotCon.Style.Add("width", intWidth.ToString() & strTextUnit)
                        If blnResponsive Then
                            pnlPSImgRotCon.Style.Add("max-width", "100%")
                        End If

                        If strTextUnit <> "%" Then
                        End If

                        ' Pixel heights are set on both panels only when Height parsed and
                        ' responsive mode is off.
                        If Not blnError AndAlso Not blnResponsive Then
                            pnlImgRot.Style.Add("height", intHeight.ToString() & "px")
                            pnlPSImgRotCon.Style.Add("height", intHeight.ToString() & "px")

                        End If
                        If Settings("BorderColour") <> "" Then
                            pnlPSImgRotCon.Style.Add("border", "1px solid " & Settings("BorderColour"))
                        End If
                        If Not Integer.TryParse(Settings("MarginTop"), intMarginTop) Then
                            intMarginTop = 0
                        End If
                        If Not Integer.TryParse(Settings("MarginRight"), intMarginRight) Then
                            intMarginRight = 0
                        End If
                        If Not Integer.TryParse(Settings("MarginBottom"), intMarginBottom) Then
                            intMarginBottom = 0
                        End If
                        If Not Integer.TryParse(Settings("MarginLeft"), intMarginLeft) Then
                            intMarginLeft = 0
                        End If
                        ' CSS margin shorthand in the order top, right, bottom, left. For example,
                        ' 5, 0, 10, 0 gives "5px 0px 10px 0px", and an unparsable side becomes
                        ' 0px.
                        pnlPSImgRotCon.Style.Add("margin", intMarginTop & "px " & intMarginRight & "px " & intMarginBottom & "px " & intMarginLeft & "px")

                        If Settings("ContainerBGColour") <> "" Then
                            strBgColour = Settings("ContainerBGColour")
                        End If
                        ' Background goes on the inner image panel and defaults to transparent.
                        pnlImgRot.Style.Add("background-color", strBgColour)


                        If blnShowNav Then
                            psSSnav.Visible = True
                        End If

                End Select

                ' Items for this module and content type, loaded for every type. Each branch below
                ' decides how they are rendered.
                Dim ColContent As List(Of PSimageRotatorInfo) = objPSImgRotCont.GetpsSlideRotators(ModuleId, intContentType)

                ' In responsive mode a placeholder item with an empty alt text is put at index 0,
                ' before counting. intItemsCount therefore includes it, and row 0 of the image
                ' list is that placeholder.
                If blnResponsive Then
                    Dim objPlaceholderItem As New PSimageRotatorInfo
                    objPlaceholderItem.AltText = ""
                    objPlaceholderItem.FilePath = "desktopmodules/psSlideRotator/images/dummy.gif"
                    ColContent.Insert(0, objPlaceholderItem)
                End If


                intItemsCount = ColContent.Count


                ' For type 1, every overlay setting is read before DataBind, because
                ' ImageList_ItemDataBound runs during DataBind and reads these fields for each
                ' row.
                Select Case intContentType
                    Case 1
                        If Settings("TitleHoverColour") <> "" Then
                            Dim strHover As String = ""
                            strHover = "<style type=""text/css"">"
                            ' The hover rule is scoped by the panel's client ID, so it only
                            ' colours links inside this module instance. !important lets it
                            ' override the theme's link colours.
                            strHover += "#" & pnlImgRot.ClientID & " a:hover{color:" & Settings("TitleHoverColour") & " !important;}"
                            strHover += "</style>"
                            Dim objLit As New LiteralControl(strHover)
                            objCSS.Controls.Add(objLit)
                        End If
                        If Not Boolean.TryParse(Settings("ShowOverlayBG"), blnShowOverlayBG) Then
                            blnShowOverlayBG = True
                        End If
                        If Not Integer.TryParse(Settings("TextOverlayAlignment"), intOverlaytextAlign) Then
                            intOverlaytextAlign = 1
                        End If
                        If Settings("TextOverlayHorizontalPosUnit") <> "" Then
                            strTextOverlayHorizPosUnit = Settings("TextOverlayHorizontalPosUnit")
                        Else
                            strTextOverlayHorizPosUnit = "px"
                        End If
                        If Settings("TextOverlayHorizontalPos") <> "" Then
                            strTextOverlayHorizPos = Settings("TextOverlayHorizontalPos")
                        Else
                            strTextOverlayHorizPos = "left"
                        End If
                        If Not Integer.TryParse(Settings("TextOverlayHorizontalPosValue"), intTextOverlayHorizPosValue) Then
                            intTextOverlayHorizPosValue = 0
                        End If

                        HTMLList.Visible = False
                        ImageList.Visible = True

                        ' DataBind raises ImageList_ItemDataBound once for each item, in list
                        ' order.
                        ImageList.DataSource = ColContent
                        ImageList.DataBind()
                    Case 2
                        HTMLList.Visible = True
                        ImageList.Visible = False
                        HTMLList.DataSource = ColContent
                        HTMLList.DataBind()
                    ' Type 3 hides both repeaters. Types 4 and 5 don't change repeater visibility
                    ' here.
                    Case 3
                        HTMLList.Visible = False
                        ImageList.Visible = False
                End Select

                Dim pnlJSIncludes As System.Web.UI.Control = Me.FindControl("pnlJSIncludes")

                ' The cycle script is only built for the two repeater types, and only when there
                ' is at least one item and the script placeholder exists.
                If intContentType = 1 Or intContentType = 2 Then
                    If pnlJSIncludes IsNot Nothing And intItemsCount > 0 Then
                        Dim strScript As String = ""
                        Dim blnPause As Boolean = False
                        Dim intSpeed As Integer = 1000
                        Dim intTransSpeed As Integer = 1000
                        Dim blnRandom As Boolean = False


                        Dim strPathToFunctionsJS As String = MapPath(ControlPath + "scripts/functions.js")

                        ' functions.js is a script template: each bracketed token below is
                        ' replaced with a value from the settings or a control client ID.
                        strScript = GetFileContents(strPathToFunctionsJS, "")

                        Boolean.TryParse(Settings("Pause"), blnPause)
                        ' Booleans are lowercased so they read as JavaScript literals. For
                        ' example, True becomes "true".
                        strScript = strScript.Replace("[PAUSE]", blnPause.ToString().ToLower())
                        strScript = strScript.Replace("[CONTROLID]", pnlPSImgRotImages.ClientID)
                        strScript = strScript.Replace("[TRANS]", strTransition)

                        Integer.TryParse(Settings("Speed"), intSpeed)
                        strScript = strScript.Replace("[SPEED]", intSpeed)

                        Integer.TryParse(Settings("TransSpeed"), intTransSpeed)
                        strScript = strScript.Replace("[TRANSSPEED]", intTransSpeed)

                        Boolean.TryParse(Settings("Random"), blnRandom)
                        strScript = strScript.Replace("[RANDOM]", blnRandom.ToString().ToLower())

                        ' The slide selector matches the wrapper class of each repeater row:
                        ' .ImageListDiv for images and .psHTMLdiv for HTML items.
                        If intContentType = 1 Then
                            strScript = strScript.Replace("[SLIDEEXPR]", ".ImageListDiv")
                        ElseIf intContentType = 2 Then
                            strScript = strScript.Replace("[SLIDEEXPR]", ".psHTMLdiv")
                        End If

                        ' [SYNC] receives 1 or 0 rather than a boolean literal. SyncEffects
                        ' defaults to on, so 1 is used when the setting doesn't parse.
                        Dim intSync As Integer = 1
                        If blnSyncEffects Then
                            intSync = 1
                        Else
                            intSync = 0
                        End If

                        strScript = strScript.Replace("[SYNC]", intSync.ToString())

                        ' The anchors get "#" so they render as links. The injected click handler
                        ' returns false, which stops the browser from following the href.
                        prev.HRef = "#"
                        [next].HRef = "#"
                        pause.HRef = "#"


                        ' With navigation on, the pause anchor toggles the cycle on the image
                        ' panel, and prev and next receive id selectors. With it off, all three
                        ' tokens are replaced with empty strings so no token text is left in the
                        ' emitted script.
                        If blnShowNav Then
                            Dim strPauseCon As String = ""

                            strPauseCon = "jQuery('#" & pause.ClientID & "').click(function() { jQuery('#" & pnlPSImgRotImages.ClientID & "').cycle('toggle'); return false; });"

                            strScript = strScript.Replace("[PAUSECONTROL]", strPauseCon)
                            strScript = strScript.Replace("[PREV]", "#" & prev.ClientID)
                            strScript = strScript.Replace("[NEXT]", "#" & [next].ClientID)
                        Else
                            strScript = strScript.Replace("[PAUSECONTROL]", "")
                            strScript = strScript.Replace("[PREV]", "")
                            strScript = strScript.Replace("[NEXT]", "")
                        End If

                        Dim obj As New LiteralControl(strScript)
                        ' Inserted at index 0, so the generated script comes before anything else
                        ' already in the placeholder.
                        pnlJSIncludes.Controls.AddAt(0, obj)


                        ' Keyed registration emits the cycle plugin include at most once per page,
                        ' even when several module instances are on it.
                        If Not DotNetNuke.UI.Utilities.ClientAPI.IsClientScriptBlockRegistered(Page, "jquery.cycle.all.min.js") Then
                            DotNetNuke.UI.Utilities.ClientAPI.RegisterClientScriptBlock(Page, "jquery.cycle.all.min.js", "<script src=""" + ControlPath + "scripts/jquery.cycle.all.min.js"" type=""text/javascript""></script>")
                        End If


                    End If
                ElseIf intContentType = 3 Then
                    ' Template types show the interactive container and build their markup from
                    ' files in the chosen template folder.
                    InterListCon.Visible = True
                    CreateInteractiveContent(ColContent)
                ElseIf intContentType = 4 Then
                    InterListCon.Visible = True
                    CreateFlexSliderContent(ColContent)
                ElseIf intContentType = 5 Then
                    InterListCon.Visible = True
                    CreateCycleFullScreenContent(ColContent)
                End If


            End If

        Catch exc As Exception	'Module failed to load
            ' Exceptions from anywhere above, including those raised inside DataBind by the row
            ' handlers, end up here.
            ProcessModuleLoadException(Me, exc)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the FlexSlider markup. template.htm is the outer shell holding [PS:FLEXITEMS], and
    ''' item_template.htm is repeated once per item. The stylesheet and script are per-module files
    ''' named with the ModuleId in the template folder named by the Template setting.
    ''' </summary>
    Protected Sub CreateFlexSliderContent(ByVal colContent As List(Of PSimageRotatorInfo))
        Dim objTemplate As Object = Settings("Template")
        Dim strPath As String = ControlPath & "templates/" & objTemplate & "/"
        Dim strTemplateFileName As String = strPath & "template.htm"
        Dim strItemTemplateFileName As String = strPath & "item_template.htm"
        Dim strStylesFileName As String = strPath & ModuleId & "_style.css"
        Dim strPathToTemplate As String = MapPath(strTemplateFileName)
        Dim strHTML As String = GetFileContents(strPathToTemplate, "")
        Dim strPathToItemTemplate As String = MapPath(strItemTemplateFileName)
        Dim strItemTemplate As String = GetFileContents(strPathToItemTemplate)
        Dim objLit As New WebControls.Literal

        objLit.Text = "<link href=""" & strStylesFileName & """ type=""text/css"" rel=""stylesheet"" />"
        ' The stylesheet link goes into the page header, so the page must have a server-side head
        ' for this call to work.
        Page.Header.Controls.Add(objLit)


        Try
            ' FlexSlider is registered once per page under a fixed key, loaded asynchronously from
            ' the current template folder.
            If Not DotNetNuke.UI.Utilities.ClientAPI.IsClientScriptBlockRegistered(Page, "jquery.flexslider-min.js") Then
                DotNetNuke.UI.Utilities.ClientAPI.RegisterClientScriptBlock(Page, "jquery.flexslider-min.js", "<script async src=""" & strPath & "jquery.flexslider-min.js"" type=""text/javascript""></script>")
            End If
        Catch exc As Exception	'Module failed to load
            ProcessModuleLoadException(Me, exc)
        End Try

        Dim strFlexSlider As String = ""
        Dim strItems As String = ""
        For Each p As PSimageRotatorInfo In colContent
            ' Each item starts from a fresh copy of the item template. For example, ModuleId 412
            ' and ItemId 7 give the element id psImg412_7.
            strFlexSlider = Replace(strItemTemplate, "[PS:LIID]", "psImg" & ModuleId & "_" & p.ItemId)
            strFlexSlider = Replace(strFlexSlider, "[PS:TITLE]", p.Title)
            ' File paths are made absolute by prefixing the application path. For example, "/app"
            ' and "Portals/0/a.jpg" give "/app/Portals/0/a.jpg".
            strFlexSlider = Replace(strFlexSlider, "[PS:BGIMAGE]", Common.Globals.ApplicationPath & "/" & p.FilePath)
            strFlexSlider = Replace(strFlexSlider, "[PS:CONTENT]", p.HTML)
            strFlexSlider = Replace(strFlexSlider, "[PS:LINKURL]", p.LinkURLFlexSlider)

            strItems += strFlexSlider

        Next

        Dim strResult As String = Replace(strHTML, "[PS:FLEXITEMS]", strItems)

        ' [PS:MODULEID] is replaced after the items are inserted, so the token works in both the
        ' outer template and the item template.
        strResult = Replace(strResult, "[PS:MODULEID]", ModuleId)

        Dim psFlexSlider As New WebControls.Literal


        psFlexSlider.Text = strResult

        psPHInter.Controls.Add(psFlexSlider)


        ' The key includes the module id, so each module instance on the page gets its own script
        ' include.
        If Not DotNetNuke.UI.Utilities.ClientAPI.IsClientScriptBlockRegistered(Page, strPath & ModuleId & "_script.js") Then
            DotNetNuke.UI.Utilities.ClientAPI.RegisterClientScriptBlock(Page, strPath & ModuleId & "_script.js", "<script async src=""" & strPath & ModuleId & "_script.js"" type=""text/javascript""></script>")
        End If

    End Sub
    ''' <summary>
    ''' Builds the full-screen cycle markup from template.htm and item_template.htm, and adds the
    ''' template's style.css and jquery.maximage.css to the page header. When the script placeholder
    ''' exists, it also fills cycleFullScreen.js from the template folder with the same tokens
    ''' Page_Load uses and registers the cycle, maximage and easing includes.
    ''' </summary>
    Protected Sub CreateCycleFullScreenContent(ByVal colContent As List(Of PSimageRotatorInfo))
        Dim pnlJSIncludes As System.Web.UI.Control = Me.FindControl("pnlJSIncludes")
        Dim objTemplate As Object = Settings("Template")

        Dim strPath As String = ControlPath & "templates/" & objTemplate & "/"
        Dim strTemplateFileName As String = strPath & "template.htm"
        Dim strItemTemplateFileName As String = strPath & "item_template.htm"
        Dim strMaxImageFileName As String = strPath & "jquery.maximage.css"
        Dim strStylesFileName As String = strPath & "style.css"
        Dim strPathToTemplate As String = MapPath(strTemplateFileName)
        Dim strHTML As String = GetFileContents(strPathToTemplate, "")
        Dim strPathToItemTemplate As String = MapPath(strItemTemplateFileName)
        Dim strItemTemplate As String = GetFileContents(strPathToItemTemplate)
        Dim objLit As New WebControls.Literal


        objLit.Text = "<link href=""" & strStylesFileName & """ type=""text/css"" rel=""stylesheet"" />"
        Page.Header.Controls.Add(objLit)

        Dim objLit1 As New WebControls.Literal
        objLit1.Text = "<link href=""" & strMaxImageFileName & """ type=""text/css"" rel=""stylesheet"" />"
        Page.Header.Controls.Add(objLit1)


        If pnlJSIncludes IsNot Nothing Then
            Dim strScript As String = ""
            Dim blnPause As Boolean = False
            Dim intSpeed As Integer = 1000
            Dim intTransSpeed As Integer = 1000
            Dim blnRandom As Boolean = False
            Dim strPathToJS As String = MapPath(strPath + "cycleFullScreen.js")

            strScript = GetFileContents(strPathToJS, "")

            Boolean.TryParse(Settings("Pause"), blnPause)
            strScript = strScript.Replace("[PAUSE]", blnPause.ToString().ToLower())
            strScript = strScript.Replace("[CONTROLID]", pnlPSImgRotImages.ClientID)
            strScript = strScript.Replace("[TRANS]", strTransition)

            Integer.TryParse(Settings("Speed"), intSpeed)
            strScript = strScript.Replace("[SPEED]", intSpeed)

            Integer.TryParse(Settings("TransSpeed"), intTransSpeed)
            strScript = strScript.Replace("[TRANSSPEED]", intTransSpeed)

            Boolean.TryParse(Settings("Random"), blnRandom)
            strScript = strScript.Replace("[RANDOM]", blnRandom.ToString().ToLower())


            ' The slide expression is the bare name psCycleMaximage, which is written into the
            ' script in place of [SLIDEEXPR].
            strScript = strScript.Replace("[SLIDEEXPR]", "psCycleMaximage")


            Dim intSync As Integer = 1
            If blnSyncEffects Then
                intSync = 1
            Else
                intSync = 0
            End If

            strScript = strScript.Replace("[SYNC]", intSync.ToString())



            prev.HRef = "#"
            [next].HRef = "#"
            pause.HRef = "#"


            If blnShowNav Then
                Dim strPauseCon As String = ""

                strPauseCon = "jQuery('#" & pause.ClientID & "').click(function() { jQuery('#" & pnlPSImgRotImages.ClientID & "').cycle('toggle'); return false; });"

                strScript = strScript.Replace("[PAUSECONTROL]", strPauseCon)
                strScript = strScript.Replace("[PREV]", "#" & prev.ClientID)
                strScript = strScript.Replace("[NEXT]", "#" & [next].ClientID)
            Else
                strScript = strScript.Replace("[PAUSECONTROL]", "")
                strScript = strScript.Replace("[PREV]", "")
                strScript = strScript.Replace("[NEXT]", "")
            End If

            Dim obj As New LiteralControl(strScript)
            pnlJSIncludes.Controls.AddAt(0, obj)


            ' This key is the same one Page_Load uses. On a page where it is already registered,
            ' the module's scripts/ copy of the cycle plugin is the one included, not the template
            ' folder copy.
            If Not DotNetNuke.UI.Utilities.ClientAPI.IsClientScriptBlockRegistered(Page, "jquery.cycle.all.min.js") Then
                DotNetNuke.UI.Utilities.ClientAPI.RegisterClientScriptBlock(Page, "jquery.cycle.all.min.js", "<script src=""" + strPath + "jquery.cycle.all.min.js"" type=""text/javascript""></script>")
            End If

            If Not DotNetNuke.UI.Utilities.ClientAPI.IsClientScriptBlockRegistered(Page, "jquery.maximage.min.js") Then
                DotNetNuke.UI.Utilities.ClientAPI.RegisterClientScriptBlock(Page, "jquery.maximage.min.js", "<script src=""" + ControlPath & "scripts/jquery.maximage.min.js"" type=""text/javascript""></script>")
            End If

            If Not DotNetNuke.UI.Utilities.ClientAPI.IsClientScriptBlockRegistered(Page, "jquery.easing.1.3.js") Then
                DotNetNuke.UI.Utilities.ClientAPI.RegisterClientScriptBlock(Page, "jquery.easing.1.3.js", "<script src=""" + ControlPath & "scripts/jquery.easing.1.3.js"" type=""text/javascript""></script>")
            End If

        End If


        Dim strCycleLi As String = ""
        Dim strItems As String = ""
        Dim intCount As Integer = 0

        ' [PS:ITEMCONCLASS] is replaced with an empty string for every item, whatever its
        ' position. intCount only counts the items.
        For Each p As PSimageRotatorInfo In colContent

            If intCount = 0 Then
                strCycleLi = Replace(strItemTemplate, "[PS:ITEMCONCLASS]", "")
            Else
                strCycleLi = Replace(strItemTemplate, "[PS:ITEMCONCLASS]", "")
            End If


            strCycleLi = Replace(strCycleLi, "[PS:TITLE]", p.Title)
            strCycleLi = Replace(strCycleLi, "[PS:BGIMAGE]", Common.Globals.ApplicationPath & "/" & p.FilePath)
            strCycleLi = Replace(strCycleLi, "[PS:CONTENT]", p.HTML)
            strCycleLi = Replace(strCycleLi, "[PS:LINKURL]", p.LinkURLFlexSlider)


            strItems += strCycleLi

            intCount += 1

        Next

        ' The joined items replace [PS:CYCLEITEMS]. The items are added to psPHInter even when the
        ' script placeholder is missing.
        Dim strResult As String = Replace(strHTML, "[PS:CYCLEITEMS]", strItems)

        Dim psCycle As New WebControls.Literal


        psCycle.Text = strResult

        psPHInter.Controls.Add(psCycle)

    End Sub

    ''' <summary>
    ''' Builds the interactive layout. button_template.htm is repeated once per item as a button, a
    ''' plain img list is built alongside it, and both are inserted into template.htm. The two
    ''' per-module stylesheets and the per-module script come from the template folder.
    ''' </summary>
    Protected Sub CreateInteractiveContent(ByVal colContent As List(Of PSimageRotatorInfo))
        Dim objTemplate As Object = Settings("Template")
        Dim strPath As String = ControlPath & "templates/" & objTemplate & "/"
        Dim strTemplateFileName As String = strPath & "template.htm"
        Dim strItemTemplateFileName As String = strPath & "button_template.htm"
        Dim strStylesFileName As String = strPath & ModuleId & "_style.css"
        Dim strButtonStylesFileName As String = strPath & ModuleId & "_button_styles.css"
        Dim strPathToTemplate As String = MapPath(strTemplateFileName)
        Dim strHTML As String = GetFileContents(strPathToTemplate, "")
        Dim strPathToItemTemplate As String = MapPath(strItemTemplateFileName)
        Dim strItemTemplate As String = GetFileContents(strPathToItemTemplate)
        Dim objLit As New WebControls.Literal

        objLit.Text = "<link href=""" & strStylesFileName & """ type=""text/css"" rel=""stylesheet"" />"
        Page.Header.Controls.Add(objLit)

        Dim objLit1 As New WebControls.Literal

        objLit1.Text = "<link href=""" & strButtonStylesFileName & """ type=""text/css"" rel=""stylesheet"" />"
        Page.Header.Controls.Add(objLit1)

        Dim strButtons As String = ""
        Dim strImages As String = ""
        Dim strBtnClass As String = ""
        Dim intBtnCount As Integer = 1
        Dim intCount As Integer = colContent.Count

        For Each p As PSimageRotatorInfo In colContent
            ' Marks the first and last buttons. For three items the classes are psSlideBtnFirst,
            ' empty, psSlideBtnLast. A single item gets only psSlideBtnFirst, because the
            ' first-position test is checked before the last-position one.
            If intBtnCount = 1 Then
                strBtnClass = "psSlideBtnFirst"
            ElseIf intBtnCount = intCount Then
                strBtnClass = "psSlideBtnLast"
            Else
                strBtnClass = ""
            End If
            ' The new button is appended first, then each replacement runs over the whole
            ' accumulated string. Earlier buttons have no tokens left, so only the new button's
            ' tokens are filled.
            strButtons += Replace(strItemTemplate, "[PS:LIID]", "psImg" & ModuleId & "_" & p.ItemId)
            strButtons = Replace(strButtons, "[PS:TITLE]", p.Title)
            strButtons = Replace(strButtons, "[PS:BGIMAGE]", Common.Globals.ApplicationPath & "/" & p.FilePath)
            strButtons = Replace(strButtons, "[PS:THUMB]", Common.Globals.ApplicationPath & "/" & p.ThumbFilePath)
            strButtons = Replace(strButtons, "[PS:CONTENT]", p.HTML)
            strButtons = Replace(strButtons, "[PS:BTNCLASS]", strBtnClass)
            ' Items without a thumbnail get the psThumbImg class, so the template's styles can
            ' treat them differently.
            If p.ThumbFilePath = "" Then
                strButtons = Replace(strButtons, "[PS:THUMBCLASS]", "psThumbImg")
            Else
                strButtons = Replace(strButtons, "[PS:THUMBCLASS]", "")
            End If

            ' Image ids use the 1-based position, not the item id. For example, the third item's
            ' image is psImg3, while its button id is psImg{ModuleId}_{ItemId}.
            strImages += "<img src='" + Common.Globals.ApplicationPath & "/" & p.FilePath + "' id='psImg" + intBtnCount.ToString() + "' alt='" + p.Title + "' />"

            intBtnCount += 1
        Next

        Dim strResult As String = Replace(strHTML, "[PS:BUTTONTEMPLATE]", strButtons)
        strResult = Replace(strResult, "[PS:IMAGES]", strImages)


        Dim psInteractive As New WebControls.Literal


        psInteractive.Text = strResult

        psPHInter.Controls.Add(psInteractive)


        If Not DotNetNuke.UI.Utilities.ClientAPI.IsClientScriptBlockRegistered(Page, strPath & ModuleId & "_script.js") Then
            DotNetNuke.UI.Utilities.ClientAPI.RegisterClientScriptBlock(Page, strPath & ModuleId & "_script.js", "<script async src=""" & strPath & ModuleId & "_script.js"" type=""text/javascript""></script>")
        End If

    End Sub


    ''' <summary>
    ''' Runs once per bound row of the image list, and acts only for content type 1. It sets the
    ''' first-image class, wires the title and image links from the item's LinkType, and positions
    ''' and styles the text overlay from the fields set in Page_Load.
    ''' </summary>
    Protected Sub ImageList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles ImageList.ItemDataBound
        If intContentType = 1 Then
            Dim ImageListDiv As Panel = e.Item.FindControl("ImageListDiv")

            ' In responsive mode, row 0 is the inserted placeholder, so its class is cleared and
            ' row 1, the first real item, gets psImgRotFirstImg. Without responsive mode, row 0
            ' gets that class when there are several items.
            If blnResponsive Then
                If intRow = 1 And intItemsCount > 1 Then
                    ImageListDiv.CssClass += " psImgRotFirstImg"
                ElseIf intRow = 0 And intItemsCount > 1 Then
                    ImageListDiv.CssClass = ""
                ElseIf intRow = 0 And intItemsCount = 1 Then
                    ImageListDiv.CssClass = ""
                End If
            Else
                If intRow = 0 And intItemsCount > 1 Then
                    ImageListDiv.CssClass += " psImgRotFirstImg"
                ElseIf intRow = 0 And intItemsCount = 1 Then
                    ImageListDiv.CssClass = ""
                End If
            End If


            ' DataItem is used late-bound, so LinkType and LinkURL are resolved at run time on the
            ' bound item.
            Dim strLinkType As String = e.Item.DataItem.LinkType

            Dim hlTitle As HyperLink = e.Item.FindControl("lnkTitle")
            Dim hlImg As HyperLink = e.Item.FindControl("lnkImg")
            Dim lblTitle As Label = e.Item.FindControl("lblTitle")
            Dim imgHotLink As Image = e.Item.FindControl("psImgLnk")
            Dim imgLink As Image = e.Item.FindControl("psImg")
            Dim strTarget As String = ""

            hlImg.Visible = False
            imgLink.Visible = False

            ' When a link exists, the link-wrapped image is shown. TitleLink moves the link onto
            ' the title and clears the image link, otherwise the title is shown as a plain label.
            If e.Item.DataItem.LinkURL <> "" Then
                hlImg.Visible = True
                ' For type "t", LinkURL holds a tab id turned into a page URL. A non-numeric value
                ' makes CInt throw, which surfaces through DataBind into Page_Load's handler.
                If strLinkType.ToLower() = "t" Then

                    If blnTitleLink Then
                        hlTitle.NavigateUrl = Common.Globals.NavigateURL(CInt(e.Item.DataItem.LinkURL))
                        hlTitle.Visible = True

                        hlImg.NavigateUrl = ""
                        lblTitle.Visible = False
                    Else
                        hlImg.NavigateUrl = Common.Globals.NavigateURL(CInt(e.Item.DataItem.LinkURL))
                        lblTitle.Visible = True
                        hlTitle.Visible = False
                    End If

                ElseIf strLinkType.ToLower() = "f" Then

                    If blnTitleLink Then
                        hlTitle.NavigateUrl = Common.Globals.LinkClick(CStr(e.Item.DataItem.LinkURL), TabId, ModuleId)
                        hlTitle.Visible = True

                        hlImg.NavigateUrl = ""
                        lblTitle.Visible = False
                    Else
                        hlImg.NavigateUrl = Common.Globals.LinkClick(CStr(e.Item.DataItem.LinkURL), TabId, ModuleId)
                        lblTitle.Visible = True
                        hlTitle.Visible = False
                    End If
                    hlTitle.Target = "_blank"
                    hlImg.Target = "_blank"
                ElseIf strLinkType.ToLower() = "u" Then


                    If blnTitleLink Then
                        hlImg.NavigateUrl = ""
                        hlTitle.Visible = True
                        lblTitle.Visible = False
                        hlTitle.NavigateUrl = e.Item.DataItem.LinkURL
                    Else
                        lblTitle.Visible = True
                        hlTitle.Visible = False
                        hlImg.NavigateUrl = e.Item.DataItem.LinkURL
                    End If


                    ' For type "u", a URL containing the current SERVER_NAME opens in the same
                    ' window, and any other URL opens in a new one.
                    strTarget = "_blank"

                    If e.Item.DataItem.LinkURL.ToString().Contains(Request.ServerVariables("SERVER_NAME")) Then
                        strTarget = "_self"
                    End If
                    hlImg.Target = strTarget
                    hlTitle.Target = strTarget
                Else
                    ' Any other link type shows the image inside its link control but with no URL,
                    ' and the title as a label.
                    hlImg.NavigateUrl = ""
                    hlTitle.Visible = False
                    lblTitle.Visible = True
                End If
                ' Prefixing "~/" makes the bound relative path application-relative. For example,
                ' "Portals/0/a.jpg" becomes "~/Portals/0/a.jpg".
                imgHotLink.ImageUrl = "~/" & imgHotLink.ImageUrl
            Else
                ' Without a link, the plain image control is shown and the title appears as a
                ' label.
                hlImg.NavigateUrl = ""
                hlTitle.Visible = False
                lblTitle.Visible = True
                imgLink.Visible = True
                imgLink.ImageUrl = "~/" & imgLink.ImageUrl


                ' For the responsive placeholder row, the CSS class is dropped and the width
                ' obtained from the mapped image file through intSmallWidth is applied.
                If intRow = 0 And intItemsCount > 1 And blnResponsive Then
                    Dim intSmallWidth As Integer, intSmallHeight As Integer
                    GaldeNoCommon.GetImageSize(Server.MapPath(imgLink.ImageUrl), intSmallWidth, intSmallHeight)
                    imgLink.CssClass = ""
                    imgLink.Width = intSmallWidth
                End If

            End If
            ' Empty alt texts are replaced with "#" on both image controls, so neither renders an
            ' empty alt text.
            If imgLink.AlternateText = "" Then
                imgLink.AlternateText = "#"
            End If
            If imgHotLink.AlternateText = "" Then
                imgHotLink.AlternateText = "#"
            End If

            Dim altTextCon As HtmlGenericControl = e.Item.FindControl("alttextCon")
            Dim titleCon As HtmlGenericControl = e.Item.FindControl("title")
            Dim altText As HtmlGenericControl = e.Item.FindControl("altText")
            Dim altTextContent As HtmlGenericControl = e.Item.FindControl("altTextContent")
            Dim strVertPos As String = "top"
            ' Reset for each row, because the custom responsive position below switches the unit
            ' to %.
            strTextOverlayVertPosUnit = "px"
            If intContentType = 1 Then
                blnShowTextOverlay = True
                ' 0 and unknown values hide the overlay. 1 is top, 2 is centered, 3 is
                ' bottom, and 4 is a custom offset.
                Select Case intShowTextOverlayPos
                    Case 0
                        blnShowTextOverlay = False
                    Case 1
                        intTextOverlayPos = 0
                    Case 2
                        ' Centres the overlay box in the fixed height. For example, Height 300 and
                        ' overlay height 60 place it at 300/2 - 60/2 = 120px from the top.
                        intTextOverlayPos = intHeight / 2 - intTextOverlayHeight / 2
                    Case 3
                        intTextOverlayPos = 0
                        strVertPos = "bottom"
                    ' In responsive mode the custom value is used directly as a percentage, for
                    ' example 25 gives top:25%. Otherwise it is a percentage of the pixel height,
                    ' so 25 of 300 gives 75px.
                    Case 4
                        If blnResponsive Then
                            intTextOverlayPos = dblCustomTextOverlayPos
                            strTextOverlayVertPosUnit = "%"
                        Else
                            intTextOverlayPos = (intHeight * dblCustomTextOverlayPos) / 100
                        End If

                    Case Else
                        blnShowTextOverlay = False
                End Select

                ' The responsive placeholder row never shows an overlay.
                If (blnResponsive) And intRow = 0 Then
                    blnShowTextOverlay = False
                End If


                If blnShowTextOverlay Then
                    altTextCon.Style.Add("position", "absolute")
                    ' The offset property is "top" or "bottom" depending on the chosen position,
                    ' and the horizontal offset uses the configured side and unit.
                    altTextCon.Style.Add(strVertPos, (intTextOverlayPos & strTextOverlayVertPosUnit))
                    altTextCon.Style.Add(strTextOverlayHorizPos, intTextOverlayHorizPosValue & strTextOverlayHorizPosUnit)
                    ' A zero overlay height or width leaves that dimension to the stylesheet.
                    If intTextOverlayHeight <> 0 Then
                        altTextCon.Style.Add("min-height", intTextOverlayHeight & "px")
                        altTextCon.Style.Add("height", "auto !important")
                        altTextCon.Style.Add("height", intTextOverlayHeight & "px")
                    End If

                    If intTextOverlayWidth <> 0 Then
                        altTextCon.Style.Add("width", intTextOverlayWidth & strTextOverlayWidthUnit)
                    End If

                    If Not blnShowOverlayBG Then
                        altTextCon.Style.Add("background", "none")
                    End If

                    Select Case intOverlaytextAlign
                        Case 1
                        Case 2
                            altTextCon.Style.Add("text-align", "right !important")
                        Case Else
                    End Select

                    ' Title and text colours come straight from the settings and are applied to
                    ' both the title container and its link.
                    titleCon.Style.Add("color", Settings("TitleColour"))
                    hlTitle.Style.Add("color", Settings("TitleColour"))

                    altTextContent.Style.Add("color", Settings("TextColour"))
                Else
                    ' A hidden overlay is removed from the output, and its inner text element is
                    ' also set to display:none.
                    altTextCon.Visible = False
                    altText.Style.Add("display", "none")
                End If

            Else
                altTextCon.Style.Add("display", "none")
                altText.Style.Add("display", "none")
            End If

            ' Counted after all styling, so the checks above see this row's zero-based index.
            intRow += 1
        End If
    End Sub

    ''' <summary>
    ''' For content type 2, counts only Item and AlternatingItem rows, so header or footer rows
    ''' don't shift the index. It gives the first HTML item psImgRotFirstImg when there are several
    ''' items. Responsive mode is not handled differently here.
    ''' </summary>
    Protected Sub HTMLList_ItemDataBound(ByVal source As Object, _
      ByVal e As RepeaterItemEventArgs) Handles HTMLList.ItemDataBound
        If (e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem) AndAlso intContentType = 2 Then
            Dim HTMLListDiv As Panel = e.Item.FindControl("psHtmlItem")
            If intRow = 0 And intItemsCount > 1 Then
                HTMLListDiv.CssClass += " psImgRotFirstImg"
            ElseIf intRow = 0 And intItemsCount = 1 Then
                HTMLListDiv.CssClass = ""
            End If
            intRow += 1
        End If
    End Sub

    ''' <summary>
    ''' Reads the whole file at the given physical path. On any failure the error is reported
    ''' through the module load exception handler and an empty string is returned, so the callers'
    ''' token replacements then run on empty text.
    ''' </summary>
    Function GetFileContents(ByVal FullPath As String, Optional ByRef ErrInfo As String = "") As String

        Dim strContents As String
        strContents = ""
        Dim objReader As IO.StreamReader
        Try
            objReader = New IO.StreamReader(FullPath)
            strContents = objReader.ReadToEnd()
            objReader.Close()
            Return strContents
        Catch Err As Exception
            ProcessModuleLoadException(Me, Err)
        End Try
        Return strContents
    End Function

    ''' <summary>
    ''' Adds one menu entry, the localized Add Content action. It points to the EditItem control and
    ''' requires edit permission on the module.
    ''' </summary>
    Public ReadOnly Property ModuleActions() As ModuleActionCollection Implements IActionable.ModuleActions
        Get
            Dim Actions As New ModuleActionCollection
            Actions.Add(GetNextActionID, Localization.GetString("AddContent.Action", LocalResourceFile), "AddContent.Action", "", "", EditUrl("EditItem"), False, SecurityAccessLevel.Edit, True, False)
            Return Actions
        End Get
    End Property

End Class
