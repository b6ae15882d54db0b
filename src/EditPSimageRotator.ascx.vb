' Drives the edit screen of an image rotator module: it loads one rotator item into a form, lists
' every item of the module's configured content type in one of two grids, and saves, deletes and
' reorders items through PSimageRotatorController. Page_Load reads the ItemId query value and the
' ContentType setting on every request, so both are set before any button or grid handler runs. On
' the first request it also chooses which controls show for that content type, fills the form and
' binds a grid. PopulateGrid stores the row count in intGridRowTotal before binding, so the
' RowDataBound handlers can hide the move buttons at either end. For content type 3,
' cmdUpdate_Click also rewrites a per-module CSS file from every item's button settings, and each
' save, delete and move ends with a redirect.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DotNetNuke.Common
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Services.Exceptions
Imports DotNetNuke.Services.Localization

Partial Public Class EditPSimageRotator
    Inherits DotNetNuke.Entities.Modules.PortalModuleBase

#Region "Private Members"

    ''' <summary>
    ''' Starts as Null.NullInteger, so the Null.IsNull checks in Page_Load, cmdUpdate_Click and
    ''' cmdDelete_Click can tell a new item from an existing one. Page_Load replaces it from the
    ''' ItemId query value on every request, postbacks included.
    ''' </summary>
    Dim ItemId As Integer = Null.NullInteger 'The ItemId of the image item
    ''' <summary>
    ''' Filled from the ContentType module setting on every request, falling back to 1. Page_Load
    ''' uses it to choose controls and a grid, and cmdUpdate_Click uses it to decide whether to
    ''' rebuild the button stylesheet.
    ''' </summary>
    Dim intContentType As Integer = 0
    ''' <summary>
    ''' Row count of the list just bound. PopulateGrid sets it before DataBind because both
    ''' RowDataBound handlers compare each row index with it during binding to find the last row.
    ''' </summary>
    Dim intGridRowTotal As Integer = 0


#End Region

#Region "Event Handlers"


    ''' -----------------------------------------------------------------------------

    ''' <summary>
    ''' Page_Load runs when the control is loaded
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Any exception in the steps below, such as a non-numeric ItemId query value, goes to the
        ' Catch at the end and is reported through ProcessModuleLoadException.
        Try

            'Hide error/message panels
            pnlMessage.Visible = False
            ' Both panels start hidden on every request; the success panel is shown again near the
            ' end only when the query string carries msg=1.
            pnlMsgSuccess.Visible = False

            'This is used to determine jQuery Library loading
            Dim blnIncludeExtRes As Boolean = False
            Dim strFileLocation As String = ""
            Dim intLoadLibrary As Integer = 0

            blnIncludeExtRes = False

            'Check the setting and see if it checks 
            If Integer.TryParse(Settings("LoadJQueryOption"), intLoadLibrary) Then
                ' A LoadJQueryOption of 2 points at the module's own scripts/jquery.min.js, and 0
                ' passes True as blnIncludeExtRes. Any other or unparsable value keeps both
                ' defaults.
                Select Case intLoadLibrary
                    Case 2
                        strFileLocation = Me.ControlPath + "scripts/jquery.min.js"
                    Case 0
                        blnIncludeExtRes = True
                End Select
            End If

            IncludeFunctions.InjectjQueryLibary(Me.Page, False, False, True, blnIncludeExtRes, strFileLocation)

            Me.cmdDelete.Visible = False

            'Determine ItemId of image
            If Not (Request.QueryString("ItemId") Is Nothing) Then
                ' Int32.Parse throws on a non-numeric value, which the surrounding Try catches.
                ' When the key is absent, ItemId keeps Null.NullInteger and the form works in add
                ' mode.
                ItemId = Int32.Parse(Request.QueryString("ItemId"))
            End If

            ' A missing or non-numeric ContentType setting is treated as 1, the image-only layout
            ' handled by the final Else branch below.
            If Not Integer.TryParse(Settings("ContentType"), intContentType) Then
                intContentType = 1
            End If

            ' Control visibility, form values and the grid are set only on the first request. On
            ' postbacks they come back from view state, so the handlers read the values the user
            ' edited.
            If Not Page.IsPostBack Then

                'Set visibility of edit controls

                If intContentType = 2 Then
                    ' Content type 2 is HTML-only: it shows the HTML editor, title and HTML grid,
                    ' and hides the file, link and alt text inputs and the image grid.
                    txeHTML.Visible = True
                    tbxAltText.Visible = False
                    ctlFile.Visible = False
                    ctlLink.Visible = False
                    lblFile.Visible = False
                    lblLink.Visible = False
                    lblHTML.Visible = True
                    lblAltText.Visible = False
                    grdHTML.Visible = True
                    grdImages.Visible = False
                    lblTitle.Visible = True
                    tbxTitle.Visible = True
                ElseIf intContentType = 3 Then
                    ' Content type 3 combines HTML with images and shows the thumbnail row and the
                    ' colour and button background rows that cmdUpdate_Click later turns into CSS.
                    txeHTML.Visible = True
                    lblHTML.Visible = True
                    grdHTML.Visible = False
                    grdImages.Visible = True
                    tbxAltText.Visible = False
                    lblAltText.Visible = False
                    psThumbRow.Visible = True
                    psThumbColourRow.Visible = True
                    psThumbColourRow2.Visible = True
                    psThumbTextColourRow.Visible = True
                    psThumbTextColourRow2.Visible = True
                    psButtonBackgroundRow.Visible = True
                    psButtonBackgroundRow2.Visible = True

                ElseIf intContentType = 4 Or intContentType = 5 Then
                    ' Content types 4 and 5 show the HTML editor next to the image grid and hide
                    ' alt text. They leave the thumbnail and colour rows as they are in the
                    ' markup.
                    txeHTML.Visible = True
                    lblHTML.Visible = True
                    grdImages.Visible = True
                    lblAltText.Visible = False
                    tbxAltText.Visible = False
                Else
                    ' Type 1 and any other value use the image-only layout, with no HTML editor
                    ' and the image grid.
                    txeHTML.Visible = False
                    lblHTML.Visible = False
                    grdHTML.Visible = False
                    grdImages.Visible = True
                End If

                ' The content type is kept in a label so that cmdUpdate_Click can read it back on
                ' postback from view state and store it on the saved item.
                Me.lblContentType.Text = CType(intContentType, String)

                'Process edit screen
                cmdDelete.Attributes.Add("onClick", "javascript:return confirm('" & Localization.GetString("DeleteItem") & "');")

                ' Edit mode: load the requested item and copy its stored fields into the form
                ' controls.
                Dim objPSimageRotatorCtl As New PSimageRotatorController

                'Update section
                If Not Null.IsNull(ItemId) Then

                    ' Looked up by both ModuleId and ItemId. When the lookup returns Nothing, the
                    ' Else branch below sends the browser back to the module view instead of
                    ' showing an empty form.
                    Dim objImage As PSimageRotatorInfo = objPSimageRotatorCtl.GetpsSlideRotator(ModuleId, ItemId)
                    If Not (objImage Is Nothing) Then
                        ' Type 2 items load only their HTML. Every other type loads the file,
                        ' link, alt text and thumbnail URLs, type 3 adds the four colours and two
                        ' button images, and types 4 and 5 add the HTML.
                        If intContentType = 2 Then
                            txeHTML.Text = objImage.HTML
                        Else
                            ctlFile.Url = objImage.FileURL
                            ctlLink.Url = objImage.LinkURL
                            tbxAltText.Text = objImage.AltText


                            ctlThumbFile.Url = objImage.ThumbFileURL

                            If intContentType = 3 Then
                                txeHTML.Text = objImage.HTML

                                ctlButtonBG.Url = objImage.ButtonFileURL
                                ctlButtonHoverBG.Url = objImage.ButtonOnFileURL
                                tbxThumbColour.Text = objImage.ButtonHexColour
                                tbxThumbHoverColour.Text = objImage.ButtonOnHexColour
                                tbxThumbTextColour.Text = objImage.ButtonTextHexColour
                                tbxThumbTextHoverColour.Text = objImage.ButtonTextOnHexColour

                            ElseIf intContentType = 4 Or intContentType = 5 Then
                                txeHTML.Text = objImage.HTML
                            End If

                        End If

                        ' Title and order load for every content type. Order goes into the hidden
                        ' field hndOrder, so that cmdUpdate_Click can write the same position back
                        ' when the item is updated.
                        tbxTitle.Text = objImage.Title

                        hndOrder.Value = CType(objImage.Order, String)

                        ctlAudit.CreatedByUser = objImage.CreatedByUserName
                        ctlAudit.CreatedDate = objImage.CreatedDate.ToString

                    Else

                        ' Passing True ends the response, so nothing after this line runs for an
                        ' item that could not be found.
                        Response.Redirect(NavigateURL(), True)

                    End If

                Else

                    ' Add mode: there is nothing to delete yet and no creation audit to show.
                    cmdDelete.Visible = False
                    ctlAudit.Visible = False

                End If

                'Populate the relevant grid
                PopulateGrid(intContentType)

            End If

            ' Script tags are dynamic controls and are not kept in view state, so they are added
            ' again on every request, postbacks included. If no control named pnlJSIncludes
            ' exists, no scripts are added.
            Dim objJSIncludes As Control = Me.FindControl("pnlJSIncludes")

            If Not (objJSIncludes Is Nothing) Then
                'add a script tag to the head
                Dim objNewHtmlScript As New HtmlControls.HtmlGenericControl("script")


                objNewHtmlScript.Attributes.Item("language") = "javascript"
                objNewHtmlScript.Attributes.Item("type") = "text/javascript"

                objNewHtmlScript.Attributes.Item("src") = ControlPath + "scripts/pimg.js"
                ' AddAt(0) puts each new control first. For type 3 the panel ends up as
                ' ColorPicker.js, then the init script label, then pimg.js, so the picker library
                ' loads before the code that calls attachColorPicker.
                objJSIncludes.Controls.AddAt(0, objNewHtmlScript)

                'Pre register the colour picker fuction for buttons
                If intContentType = 3 Then
                    ' One attachColorPicker call is built for each of the four colour text boxes,
                    ' using their rendered ClientIDs so the jQuery selectors match the generated
                    ' HTML element ids.
                    Dim strAttachCalls As String = "jQuery('#" + tbxThumbColour.ClientID + "').attachColorPicker();"
                    strAttachCalls += "jQuery('#" + tbxThumbHoverColour.ClientID + "').attachColorPicker();"
                    strAttachCalls += "jQuery('#" + tbxThumbTextColour.ClientID + "').attachColorPicker();"
                    strAttachCalls += "jQuery('#" + tbxThumbTextHoverColour.ClientID + "').attachColorPicker();"


                    ' GetFileContents returns an empty string if the file cannot be read. In that
                    ' case the Replace is skipped and the label renders nothing.
                    Dim strFileContents As String = GetFileContents(MapPath(Me.ControlPath + "scripts/ColorPickerInit.js"))

                    If (strFileContents <> "") Then
                        ' The template marks where the calls go with the literal [CONTROLS]. Each
                        ' occurrence is replaced with the four attach calls built above.
                        strFileContents = strFileContents.Replace("[CONTROLS]", strAttachCalls)
                    End If

                    'finally register it before the page closes
                    Dim lblTemplateJS As New Label
                    lblTemplateJS.Text = strFileContents
                    objJSIncludes.Controls.AddAt(0, lblTemplateJS)

                    'add the colour picker script tag
                    objNewHtmlScript = New HtmlControls.HtmlGenericControl("script")

                    objNewHtmlScript.Attributes.Item("language") = "javascript"
                    objNewHtmlScript.Attributes.Item("type") = "text/javascript"

                    objNewHtmlScript.Attributes.Item("src") = ControlPath + "scripts/ColorPicker.js"
                    objJSIncludes.Controls.AddAt(0, objNewHtmlScript)

                End If
            End If

            'Show message bar (if neccessary)
            If Me.Request.QueryString("msg") = "1" Then
                ' cmdUpdate_Click redirects here with msg=1 after a successful save, which is what
                ' turns on the success panel.
                pnlMsgSuccess.Visible = True
            End If


        Catch exc As Exception
            ' Hands the exception to the platform's module exception handling, which takes the
            ' place of the control's normal output.
            ProcessModuleLoadException(Me, exc)
        End Try
    End Sub


    ''' <summary>
    ''' Provide selection code for the grid view
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Sub grdImages_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdImages.RowDataBound

        ' Only data rows carry the delete, preview and move controls, so header and footer rows
        ' are skipped.
        If e.Row.RowType = DataControlRowType.DataRow Then
            'Creates a reference to the button
            Dim btnDel As ImageButton
            ' FindControl returns Nothing when the row template has no control with this id, hence
            ' the check before adding the confirm prompt.
            btnDel = CType(e.Row.FindControl("btnDelete"), ImageButton)

            'Checks to make sure its not null
            If Not btnDel Is Nothing Then
                'Adds the onclick event with a confirmation message
                btnDel.Attributes.Add("onClick", "javascript:return confirm('" & Localization.GetString("DeleteItem") & "');")

            End If


            'Creates a reference to the preview image
            Dim imgPreview As Image
            ' The preview image keeps a root-relative path in its img_src attribute for client
            ' script. That path is prefixed with the application root, and its ImageUrl is made
            ' relative to this control's folder.
            imgPreview = CType(e.Row.FindControl("imgPreview"), Image)

            'Checks to make sure its not null
            If Not imgPreview Is Nothing Then
                Dim strSrc As String = imgPreview.Attributes("img_src")
                imgPreview.Attributes("img_src") = Page.ResolveUrl("~/") + strSrc
                imgPreview.ImageUrl = Me.ControlPath & imgPreview.ImageUrl

            End If


            Dim btnDown As ImageButton
            Dim btnUp As ImageButton

            'First row remove move up button
            If e.Row.RowIndex = 0 Then
                ' The first row cannot move up. Hiding the button keeps grdImages_rowCommand from
                ' reading a DataKeys index of -1.
                btnUp = CType(e.Row.FindControl("btnUp"), ImageButton)

                If Not btnUp Is Nothing Then
                    btnUp.Visible = False
                End If
            End If

            'Last row remove movedown button
            If e.Row.RowIndex = intGridRowTotal - 1 Then
                ' The last row cannot move down, so its button is hidden and the handler never
                ' reads a DataKeys index past the end. With one row, index 0 is both first and
                ' last, so both buttons are hidden.
                btnDown = CType(e.Row.FindControl("btnDown"), ImageButton)

                If Not btnDown Is Nothing Then
                    btnDown.Visible = False
                End If

                btnUp = CType(e.Row.FindControl("btnUp"), ImageButton)

                If Not btnUp Is Nothing Then
                    ' With its down button hidden, the last row's up button gets the psImgSortUp
                    ' class instead of its usual styling.
                    btnUp.CssClass = "psImgSortUp"
                End If

            End If


        End If

    End Sub


    ''' <summary>
    ''' Provide selection code for the grid view
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Sub grdHTML_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdHTML.RowDataBound

        ' Same rules as grdImages_RowDataBound, minus the preview image step: confirm on delete,
        ' no up button on the first row, no down button on the last row.
        If e.Row.RowType = DataControlRowType.DataRow Then
            'Creates a reference to the button
            Dim btnDel As ImageButton
            btnDel = CType(e.Row.FindControl("btnDelete"), ImageButton)

            'Checks to make sure its not null
            If Not btnDel Is Nothing Then
                'Adds the onclick event with a confirmation message
                btnDel.Attributes.Add("onClick", "javascript:return confirm('" & Localization.GetString("DeleteItem") & "');")

            End If

            Dim btnDown As ImageButton
            Dim btnUp As ImageButton

            'First row remove move up button
            If e.Row.RowIndex = 0 Then
                btnUp = CType(e.Row.FindControl("btnUp"), ImageButton)

                If Not btnUp Is Nothing Then
                    btnUp.Visible = False
                End If
            End If

            'Last row remove movedown button
            If e.Row.RowIndex = intGridRowTotal - 1 Then
                btnDown = CType(e.Row.FindControl("btnDown"), ImageButton)

                If Not btnDown Is Nothing Then
                    btnDown.Visible = False
                End If

                btnUp = CType(e.Row.FindControl("btnUp"), ImageButton)

                If Not btnUp Is Nothing Then
                    btnUp.CssClass = "psImgSortUp"
                End If

            End If


        End If

    End Sub

    ''' <summary>
    ''' Types 1, 3, 4 and 5 bind the image grid; any other value, including 2, binds the HTML grid.
    ''' intGridRowTotal is set before DataBind because RowDataBound reads it during binding. For
    ''' example, 3 records give a total of 3, so row index 2 loses its down button.
    ''' </summary>
    Private Sub PopulateGrid(ByVal intContentType As Integer)

        Dim objPSimageRotatorCtl As New PSimageRotatorController

        'Get all records for current module instance

        Dim PSimageRotatorRecords As List(Of PSimageRotatorInfo) = objPSimageRotatorCtl.GetpsSlideRotators(ModuleId, intContentType)
        If (intContentType = 1) Or (intContentType = 3) Or (intContentType = 4) Or (intContentType = 5) Then
            grdImages.DataSource = PSimageRotatorRecords
            intGridRowTotal = PSimageRotatorRecords.Count
            grdImages.DataBind()
        Else
            grdHTML.DataSource = PSimageRotatorRecords
            intGridRowTotal = PSimageRotatorRecords.Count
            grdHTML.DataBind()
        End If

    End Sub

    ''' <summary>
    ''' Leaves the edit screen for the module's normal view without saving anything.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Try
            'Redirect browser
            Response.Redirect(NavigateURL(), True)
        Catch exc As Exception
            'Control can not load
            ProcessModuleLoadException(Me, exc)
        End Try

    End Sub

    ''' <summary>
    ''' Redirect user back to module
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub cmdReturn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReturn.Click

        ' Same result as cmdCancel_Click, for the return button.
        Try
            'Redirect browser
            Response.Redirect(NavigateURL(), True)
        Catch exc As Exception
            'Control can not load
            ProcessModuleLoadException(Me, exc)
        End Try

    End Sub


    ''' <summary>
    ''' Update the database with new / updated image
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub cmdUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click

        ' Runs after Page_Load, so ItemId and intContentType already hold this request's query
        ' string and module setting values.
        Try

            'Update slide image

            'Save object
            Dim objPSimageRotatorCtl As New PSimageRotatorController
            ' Every field is read from its control whatever the content type, so values of hidden
            ' controls are saved too.
            Dim objPSimageRotatorInfo As New PSimageRotatorInfo

            objPSimageRotatorInfo.ModuleId = ModuleId
            objPSimageRotatorInfo.ItemId = ItemId

            objPSimageRotatorInfo.AltText = tbxAltText.Text
            objPSimageRotatorInfo.FileURL = ctlFile.Url
            objPSimageRotatorInfo.LinkURL = ctlLink.Url
            objPSimageRotatorInfo.LinkType = ctlLink.UrlType
            objPSimageRotatorInfo.CreatedByUser = UserId
            objPSimageRotatorInfo.HTML = txeHTML.RichText.Text
            objPSimageRotatorInfo.Title = tbxTitle.Text
            ' The content type comes from the label written on the first load, not from the
            ' current module setting.
            objPSimageRotatorInfo.ContentType = CType(lblContentType.Text, Integer)

            objPSimageRotatorInfo.ThumbFileURL = ctlThumbFile.Url

            objPSimageRotatorInfo.ButtonFileURL = ctlButtonBG.Url
            objPSimageRotatorInfo.ButtonOnFileURL = ctlButtonHoverBG.Url
            objPSimageRotatorInfo.ButtonHexColour = tbxThumbColour.Text
            objPSimageRotatorInfo.ButtonOnHexColour = tbxThumbHoverColour.Text
            objPSimageRotatorInfo.ButtonTextHexColour = tbxThumbTextColour.Text
            objPSimageRotatorInfo.ButtonTextOnHexColour = tbxThumbTextHoverColour.Text

            'Insert or update profile
            If Null.IsNull(ItemId) Then
                'New Item
                objPSimageRotatorInfo.Order = 0
                ' A new item always starts with Order 0. Existing items keep the order read into
                ' hndOrder when the form was loaded.
                objPSimageRotatorCtl.AddPSimageRotator(objPSimageRotatorInfo)
            Else
                'Update Item
                objPSimageRotatorInfo.Order = CType(hndOrder.Value, Integer)
                objPSimageRotatorCtl.UpdatepsSlideRotator(objPSimageRotatorInfo)
            End If

            'If its the button template then i need to create a personalised css table
            If intContentType = 3 Then
                'Set up
                Dim strFileContents As String = ""
                ' The CSS file path is built from the Template setting and the module id, so each
                ' module instance writes its own file. For module 12 it ends in
                ' templates/<Template>/12_button_styles.css under the control's folder.
                Dim objTemplate As Object = Settings("Template")
                Dim strCacheFileName As String = Me.ControlPath & "templates/" & objTemplate & "/" & CType(Me.ModuleId, String) & "_button_styles.css"
                Dim strUrl As String = ""

                Dim objFileCtrl As New DotNetNuke.Services.FileSystem.FileController
                Dim objFileInfo As DotNetNuke.Services.FileSystem.FileInfo

                'Get all the records
                Dim lstPSimageRotatorList As List(Of PSimageRotatorInfo) = objPSimageRotatorCtl.GetpsSlideRotators(ModuleId, intContentType)
                ' The whole stylesheet is rebuilt from every type 3 item of the module, not just
                ' the one saved, and the file is fully overwritten each time. For item 7 of module
                ' 12 with only a background colour set, the output is
                ' #psImg12_7{background-color:...;} followed by .psImg12_7_hover{cursor:pointer;}
                ' and .active-psImg12_7{cursor:default;}.
                For Each objImage As PSimageRotatorInfo In lstPSimageRotatorList
                    strFileContents = strFileContents + "#psImg" + Me.ModuleId.ToString + "_" + objImage.ItemId.ToString + "{"

                    'create the css
                    If objImage.ButtonFileURL <> "" Then
                        ' The first seven characters of the stored URL are skipped, and the rest
                        ' must parse as an integer file id. A shorter or non-numeric value throws,
                        ' and the outer Catch handles it before anything is written.
                        objFileInfo = objFileCtrl.GetFileById(Int32.Parse(objImage.ButtonFileURL.Substring(7)), Me.PortalId)
                        If Not objFileInfo Is Nothing Then
                            ' The public URL is the portal's home directory, followed by the
                            ' file's folder and file name. If the file id is not found, no
                            ' background image is written for that rule.
                            strUrl = PortalSettings.HomeDirectory + objFileInfo.Folder + objFileInfo.FileName
                            strFileContents = strFileContents + "background-image:url('" + strUrl + "');"
                        End If
                    End If

                    If objImage.ButtonHexColour <> "" Then strFileContents = strFileContents + "background-color:" + objImage.ButtonHexColour + ";"

                    strFileContents = strFileContents + "}"
                    strFileContents = strFileContents + vbCrLf

                    If objImage.ButtonTextHexColour <> "" Then
                        strFileContents = strFileContents + "#psImg" + CStr(Me.ModuleId) + "_" + CStr(objImage.ItemId) + " h2{color:" + objImage.ButtonTextHexColour + ";}"
                        strFileContents = strFileContents + vbCrLf
                    End If

                    strFileContents = strFileContents + ".psImg" + CStr(ModuleId) + "_" + CStr(objImage.ItemId) + "_hover{cursor:pointer;"

                    ' The hover rule uses the "on" colour and image with !important, so they win
                    ' over the base #psImg rule while the hover class is applied.
                    If objImage.ButtonOnHexColour <> "" Then strFileContents = strFileContents + "background-color:" + objImage.ButtonOnHexColour + " !important;"

                    If objImage.ButtonOnFileURL <> "" Then
                        objFileInfo = objFileCtrl.GetFileById(Int32.Parse(objImage.ButtonOnFileURL.Substring(7)), Me.PortalId)
                        If Not objFileInfo Is Nothing Then
                            strUrl = PortalSettings.HomeDirectory + objFileInfo.Folder + objFileInfo.FileName
                            strFileContents = strFileContents + "background-image:url('" + strUrl + "') !important;"
                        End If
                    End If

                    strFileContents = strFileContents + "}"
                    strFileContents = strFileContents + vbCrLf

                    If objImage.ButtonTextOnHexColour <> "" Then
                        strFileContents = strFileContents + ".psImg" + CStr(ModuleId) + "_" + CStr(objImage.ItemId) + "_hover h2{color:" + objImage.ButtonTextOnHexColour + " !important;}"
                        strFileContents = strFileContents + vbCrLf
                    End If
                    ' The active rule repeats the hover colour, image and text colour, but with a
                    ' default cursor.
                    strFileContents = strFileContents + ".active-psImg" + CStr(ModuleId) + "_" + CStr(objImage.ItemId) + "{cursor:default;"

                    If objImage.ButtonOnHexColour <> "" Then strFileContents = strFileContents + "background-color:" + objImage.ButtonOnHexColour + " !important;"

                    If objImage.ButtonOnFileURL <> "" Then
                        objFileInfo = objFileCtrl.GetFileById(Int32.Parse(objImage.ButtonOnFileURL.Substring(7)), Me.PortalId)
                        If Not objFileInfo Is Nothing Then
                            strUrl = PortalSettings.HomeDirectory + objFileInfo.Folder + objFileInfo.FileName
                            strFileContents = strFileContents + "background-image:url('" + strUrl + "') !important;"
                        End If
                    End If

                    strFileContents = strFileContents + "}"
                    strFileContents = strFileContents + vbCrLf

                    If objImage.ButtonTextOnHexColour <> "" Then
                        strFileContents = strFileContents + ".active-psImg" + CStr(ModuleId) + "_" + CStr(objImage.ItemId) + " h2{color:" + objImage.ButtonTextOnHexColour + " !important;}"
                        strFileContents = strFileContents + vbCrLf
                    End If


                Next


                ' SaveFileContents passes a write error on, so the error shows instead of the
                ' redirect and success message.
                SaveFileContents(strFileContents, MapPath(strCacheFileName))

            End If

            'Redirect
            Response.Redirect(EditUrl("", "", "EditItem", "msg=1"))

        Catch exc As Exception
            ProcessModuleLoadException(Me, exc)
        End Try

    End Sub


    ''' <summary>
    ''' Opens the file with append set to False, so any existing file is replaced. Using disposes
    ''' the writer even if Write throws, and the exception passes on to the caller.
    ''' </summary>
    Sub SaveFileContents(ByVal strContent As String, ByVal FullPath As String)
        Using sw As New System.IO.StreamWriter(FullPath, False)
            sw.Write(strContent)
            sw.Flush()
            sw.Close()
        End Using
    End Sub


    ''' <summary>
    ''' Delete slide image from datastore
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelete.Click

        ' ItemId comes from the query string, so this deletes the item opened in the form. In add
        ' mode nothing is deleted, and the browser is still redirected.
        Try
            'Only attempt to delete object if its been loaded from the datastore
            If Not Null.IsNull(ItemId) Then

                'Delete object
                Dim objPSimageRotatorCtl As New PSimageRotatorController
                objPSimageRotatorCtl.DeletepsSlideRotator(ModuleId, ItemId)

            End If

            'Redirect
            Response.Redirect(NavigateURL(), True)

        Catch exc As Exception
            ProcessModuleLoadException(Me, exc)
        End Try

    End Sub

    ''' <summary>
    ''' Handle user navigation from datagrid
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub grdImages_rowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles grdImages.RowCommand

        'Redirect to Edit - we should do it this way because we are passing additional data - column values - into the Edit Page
        If e.CommandName = "Delete" Then
            ' For Delete and Edit commands, the command argument is read as the item id, not as a
            ' row index.
            Dim DeletedId As Integer = CType(e.CommandArgument, Integer)
            DeleteItem(DeletedId)
        End If

        If e.CommandName = "Edit" Then
            Dim ItemId As Integer = CType(e.CommandArgument, Integer)
            ' Reopens this edit screen with the chosen item id in the query string, where
            ' Page_Load picks it up.
            Response.Redirect(EditUrl("ItemId", ItemId.ToString, "EditItem"))
        End If

        'Move item down
        If e.CommandName = "MoveDown" Then
            ' For move commands, the command argument is read as the row index. It is used to look
            ' up that row's Order and ItemID data keys, so the grid must be bound with both key
            ' names.
            Dim index As Integer = CType(e.CommandArgument, Integer)

            Dim intOrder As Integer = CType(CType(sender, GridView).DataKeys(index).Values("Order"), Integer)
            Dim intItemId As Integer = CType(CType(sender, GridView).DataKeys(index).Values("ItemID"), Integer)
            Dim intDestIndex As Integer = index + 1
            ' The neighbour below is index + 1. RowDataBound hides the down button on the last
            ' row, so this index stays within DataKeys for rows that show the button.
            Dim intDestOrder As Integer = CType(CType(sender, GridView).DataKeys(intDestIndex).Values("Order"), Integer)
            Dim intDestItemId As Integer = CType(CType(sender, GridView).DataKeys(intDestIndex).Values("ItemID"), Integer)

            Dim objPSimageRotatorCtl As New PSimageRotatorController

            Dim objPSimageRotatorInfo As PSimageRotatorInfo = objPSimageRotatorCtl.GetpsSlideRotator(ModuleId, intItemId)

            If Not objPSimageRotatorInfo Is Nothing Then

                ' The move swaps the Order values of the two items. For example, a row with Order
                ' 5 above a row with Order 8 ends with 8 and 5. If both values are equal, as with
                ' two items added with Order 0, both stay unchanged.
                objPSimageRotatorInfo.Order = intDestOrder
                objPSimageRotatorCtl.UpdatepsSlideRotator(objPSimageRotatorInfo)

            End If

            ' Each item is reloaded and updated separately. An item that cannot be found is
            ' skipped, while the other one is still updated.
            objPSimageRotatorInfo = objPSimageRotatorCtl.GetpsSlideRotator(ModuleId, intDestItemId)
            If Not objPSimageRotatorInfo Is Nothing Then

                objPSimageRotatorInfo.Order = intOrder
                objPSimageRotatorCtl.UpdatepsSlideRotator(objPSimageRotatorInfo)

            End If
            'Redirect
            Response.Redirect(EditUrl("EditItem"))

        End If

        'Move item up
        If e.CommandName = "MoveUp" Then
            ' Mirrors MoveDown with the neighbour above at index - 1. Hiding the up button on the
            ' first row keeps this index from going below 0.
            Dim index As Integer = CType(e.CommandArgument, Integer)

            Dim intOrder As Integer = CType(CType(sender, GridView).DataKeys(index).Values("Order"), Integer)
            Dim intItemId As Integer = CType(CType(sender, GridView).DataKeys(index).Values("ItemID"), Integer)
            Dim intDestIndex As Integer = index - 1
            Dim intDestOrder As Integer = CType(CType(sender, GridView).DataKeys(intDestIndex).Values("Order"), Integer)
            Dim intDestItemId As Integer = CType(CType(sender, GridView).DataKeys(intDestIndex).Values("ItemID"), Integer)

            Dim objPSimageRotatorCtl As New PSimageRotatorController

            Dim objPSimageRotatorInfo As PSimageRotatorInfo = objPSimageRotatorCtl.GetpsSlideRotator(ModuleId, intItemId)

            If Not objPSimageRotatorInfo Is Nothing Then

                objPSimageRotatorInfo.Order = intDestOrder
                objPSimageRotatorCtl.UpdatepsSlideRotator(objPSimageRotatorInfo)

            End If

            objPSimageRotatorInfo = objPSimageRotatorCtl.GetpsSlideRotator(ModuleId, intDestItemId)
            If Not objPSimageRotatorInfo Is Nothing Then

                objPSimageRotatorInfo.Order = intOrder
                objPSimageRotatorCtl.UpdatepsSlideRotator(objPSimageRotatorInfo)

            End If
            'Redirect
            Response.Redirect(EditUrl("EditItem"))

        End If


    End Sub

    ''' <summary>
    ''' Handle user navigation from datagrid
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub grdHTML_rowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles grdHTML.RowCommand

        'Redirect to Edit - we should do it this way because we are passing additional data - column values - into the Edit Page
        If e.CommandName = "Delete" Then
            ' Same command handling as grdImages_rowCommand, applied to the HTML grid's rows and
            ' data keys.
            Dim DeletedId As Integer = CType(e.CommandArgument, Integer)
            DeleteItem(DeletedId)
        End If

        If e.CommandName = "Edit" Then
            Dim ItemId As Integer = CType(e.CommandArgument, Integer)
            Response.Redirect(EditUrl("ItemId", ItemId.ToString, "EditItem"))
        End If

        'Move item down
        If e.CommandName = "MoveDown" Then
            Dim index As Integer = CType(e.CommandArgument, Integer)

            Dim intOrder As Integer = CType(CType(sender, GridView).DataKeys(index).Values("Order"), Integer)
            Dim intItemId As Integer = CType(CType(sender, GridView).DataKeys(index).Values("ItemID"), Integer)
            Dim intDestIndex As Integer = index + 1
            Dim intDestOrder As Integer = CType(CType(sender, GridView).DataKeys(intDestIndex).Values("Order"), Integer)
            Dim intDestItemId As Integer = CType(CType(sender, GridView).DataKeys(intDestIndex).Values("ItemID"), Integer)

            Dim objPSimageRotatorCtl As New PSimageRotatorController

            Dim objPSimageRotatorInfo As PSimageRotatorInfo = objPSimageRotatorCtl.GetpsSlideRotator(ModuleId, intItemId)

            If Not objPSimageRotatorInfo Is Nothing Then

                objPSimageRotatorInfo.Order = intDestOrder
                objPSimageRotatorCtl.UpdatepsSlideRotator(objPSimageRotatorInfo)

            End If

            objPSimageRotatorInfo = objPSimageRotatorCtl.GetpsSlideRotator(ModuleId, intDestItemId)
            If Not objPSimageRotatorInfo Is Nothing Then

                objPSimageRotatorInfo.Order = intOrder
                objPSimageRotatorCtl.UpdatepsSlideRotator(objPSimageRotatorInfo)

            End If
            'Redirect
            Response.Redirect(EditUrl("EditItem"))

        End If

        'Move item up
        If e.CommandName = "MoveUp" Then
            Dim index As Integer = CType(e.CommandArgument, Integer)

            Dim intOrder As Integer = CType(CType(sender, GridView).DataKeys(index).Values("Order"), Integer)
            Dim intItemId As Integer = CType(CType(sender, GridView).DataKeys(index).Values("ItemID"), Integer)
            Dim intDestIndex As Integer = index - 1
            Dim intDestOrder As Integer = CType(CType(sender, GridView).DataKeys(intDestIndex).Values("Order"), Integer)
            Dim intDestItemId As Integer = CType(CType(sender, GridView).DataKeys(intDestIndex).Values("ItemID"), Integer)

            Dim objPSimageRotatorCtl As New PSimageRotatorController

            Dim objPSimageRotatorInfo As PSimageRotatorInfo = objPSimageRotatorCtl.GetpsSlideRotator(ModuleId, intItemId)

            If Not objPSimageRotatorInfo Is Nothing Then

                objPSimageRotatorInfo.Order = intDestOrder
                objPSimageRotatorCtl.UpdatepsSlideRotator(objPSimageRotatorInfo)

            End If

            objPSimageRotatorInfo = objPSimageRotatorCtl.GetpsSlideRotator(ModuleId, intDestItemId)
            If Not objPSimageRotatorInfo Is Nothing Then

                objPSimageRotatorInfo.Order = intOrder
                objPSimageRotatorCtl.UpdatepsSlideRotator(objPSimageRotatorInfo)

            End If
            'Redirect
            Response.Redirect(EditUrl("EditItem"))

        End If


    End Sub

    ''' <summary>
    ''' Left empty on purpose. A GridView raises RowDeleting for a command named Delete and throws
    ''' if no handler is attached, while the actual deletion happens in DeleteItem from the
    ''' RowCommand handler.
    ''' </summary>
    Private Sub grdImages_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles grdImages.RowDeleting

    End Sub


    Private Sub grdHTML_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles grdHTML.RowDeleting

    End Sub

    ''' <summary>
    ''' Delete an item - passed from grid control
    ''' </summary>
    ''' <param name="ItemId"></param>
    ''' <remarks>
    ''' </remarks>
    Public Sub DeleteItem(ByVal ItemId As Integer)

        ' Called from both grids' Delete commands with the item id from the command argument. It
        ' deletes only when the id is not the null integer, then reloads this edit screen to
        ' rebind the grid.
        Try
            'Only attempt to delete object if its been loaded from the datastore
            If Not Null.IsNull(ItemId) Then

                'Delete object
                Dim objPSimageRotatorCtl As New PSimageRotatorController
                objPSimageRotatorCtl.DeletepsSlideRotator(ModuleId, ItemId)

            End If

            'Redirect
            Response.Redirect(EditUrl("EditItem"))

        Catch exc As Exception
            ProcessModuleLoadException(Me, exc)
        End Try

    End Sub

    ''' <summary>
    ''' Clear textbox form
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub ClearForm()

        ' Empties the alt text, HTML and title inputs; the URL pickers, colours and hidden order
        ' value are left as they are.
        Try
            'Clear the form
            tbxAltText.Text = ""

            txeHTML.Text = ""
            tbxTitle.Text = ""
        Catch exc As Exception
            ProcessModuleLoadException(Me, exc)
        End Try

    End Sub

    ''' <summary>
    ''' Loads in a template from the file location
    ''' </summary>
    ''' <param name="FullPath"></param>
    ''' <param name="ErrInfo"></param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Private Function GetFileContents(ByVal FullPath As String, Optional ByRef ErrInfo As String = "") As String

        ' Returns an empty string if the file cannot be opened or read. The exception is reported
        ' through ProcessModuleLoadException instead of being passed on, so callers check for an
        ' empty result.
        Dim strContents As String = ""
        Try
            Dim objStreamReader As New System.IO.StreamReader(FullPath)
            strContents = objStreamReader.ReadToEnd()
            objStreamReader.Close()

        Catch objException As Exception
            ProcessModuleLoadException(Me, objException)
        End Try

        Return strContents
    End Function

#End Region


End Class
