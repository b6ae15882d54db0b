Imports System.Net
Imports System.Net.Http
Imports Xunit

' The edit screen (ctl=EditItem) of the seeded modules, driven over HTTP with the postbacks its
' links and buttons send.
<Collection("Site")>
Public Class EditTests

    ''' <summary>
    ''' Drives the edit screen over HTTP as a browser would, with a client that does not follow
    ''' redirects so each 302 and its Location can be checked. PostBack fetches the page, takes its
    ''' fields through PageTests.FormFields, overrides the named ones and posts them back, returning
    ''' where the server redirects. ClickRow builds the posted name of a grid image button so row
    ''' actions take the same path. After each postback the tests read the database through the
    ''' controller to see what was saved, moved or deleted.
    ''' </summary>
    Private Shared ReadOnly client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False}) With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}
    Private ReadOnly controller As New PSimageRotatorController

    ''' <summary>
    ''' Each seeded module sits on the tab with the same number, so one id fills both tabid and mid;
    ''' query is appended as given and starts with &amp;, so EditPage(1, "&amp;msg=1") gives
    ''' /Default.aspx?tabid=1&amp;ctl=EditItem&amp;mid=1&amp;msg=1.
    ''' </summary>
    Private Shared Function EditPage(ByVal moduleId As Integer, Optional ByVal query As String = "") As String
        Return "/Default.aspx?tabid=" & moduleId & "&ctl=EditItem&mid=" & moduleId & query
    End Function

    ''' <summary>Opens the page and posts its form back with the given name/value pairs changed; where it redirects.</summary>
    Private Shared Function PostBack(ByVal url As String, ByVal ParamArray changes() As String) As String
        ' Starting from the page's own fields keeps its hidden state, such as the view state, in
        ' the post, so the server treats it as a postback of that page.
        Dim form As Dictionary(Of String, String) = PageTests.FormFields(PageTests.GetPage(url))
        ' changes holds name and value in turn, so its length must be even; a name missing from
        ' the page is added.
        For i As Integer = 0 To changes.Length - 1 Step 2
            form(changes(i)) = changes(i + 1)
        Next
        Dim response As HttpResponseMessage = client.PostAsync(url, New FormUrlEncodedContent(form)).Result
        ' A 200 response, such as the form shown again with an error, fails here.
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Return response.Headers.Location.OriginalString
    End Function

    ''' <summary>Clicks the image button of a grid row (the first row is ctl01).</summary>
    Private Shared Function ClickRow(ByVal moduleId As Integer, ByVal row As Integer, ByVal button As String) As String
        ' Row 2 of module 1 with btnUp gives ctr1$grdImages$ctl03$btnUp; an image button reports
        ' its click as the .x and .y coordinates of that name.
        Dim name As String = "ctr" & moduleId & "$grdImages$ctl" & (row + 1).ToString("00") & "$" & button
        Return PostBack(EditPage(moduleId), name & ".x", "1", name & ".y", "1")
    End Function

    <Fact>
    Public Sub AddSavesTheFieldsOfEachContentTypeAndShowsTheSuccessMessage()
        ' Both modules are emptied so Single finds exactly the slide each postback creates.
        DataTests.Clear(1) : DataTests.Clear(2)
        ' Setting __EVENTTARGET to the button's name raises its click as the page's postback
        ' script would.
        Dim target As String = PostBack(EditPage(1), "ctr1$tbxTitle", "New image", "ctr1$tbxAltText", "Its alt text", "ctr1$ctlFile$Url", "FileID=2",
                                        "ctr1$ctlLink$Url", "http://example.org/", "__EVENTTARGET", "ctr1$cmdUpdate")
        ' A save redirects back to the screen with msg=1, and that page shows the success text.
        Assert.Equal(EditPage(1, "&msg=1"), target)
        Assert.Contains("The slide has been saved.", PageTests.GetPage(target))
        Dim image As PSimageRotatorInfo = controller.GetpsSlideRotators(1, 1).Single()
        Assert.Equal({"New image", "Its alt text", "FileID=2", "http://example.org/", "U", "Host Account"},
                     {image.Title, image.AltText, image.FileURL, image.LinkURL, image.LinkType, image.CreatedByUserName})

        PostBack(EditPage(2), "ctr2$tbxTitle", "New HTML", "ctr2$txeHTML$RichText", "<h3>Hello</h3>", "__EVENTTARGET", "ctr2$cmdUpdate")
        Dim html As PSimageRotatorInfo = controller.GetpsSlideRotators(2, 2).Single()
        ' The post sets no content type, so the 2 is expected to come from module 2 itself.
        Assert.Equal({"New HTML", "<h3>Hello</h3>", "", 2}, {html.Title, html.HTML, html.FileURL, html.ContentType})
    End Sub

    <Fact>
    Public Sub EditLoadsTheSlideShowsTheAuditAndKeepsItsOrder()
        Dim slides = PageTests.Fill(1, 1, DataTests.Slide(0, "First"), DataTests.Slide(0, "Second"))
        Dim url As String = EditPage(1, "&ItemId=" & slides(0).ItemId)
        Dim page As String = PageTests.GetPage(url)
        Assert.Contains("value=""First""", page)
        Assert.Contains("Created By: Host Account", page)

        ' Only the title changes; the alt text and Order are expected to survive the save.
        PostBack(url, "ctr1$tbxTitle", "First, edited", "__EVENTTARGET", "ctr1$cmdUpdate")
        Dim edited As PSimageRotatorInfo = controller.GetpsSlideRotator(1, slides(0).ItemId)
        Assert.Equal({"First, edited", "alt First", CStr(slides(0).Order)}, {edited.Title, edited.AltText, CStr(edited.Order)})
    End Sub

    <Fact>
    Public Sub AnItemOfAnotherModuleOrNoneReturnsToThePage()
        Dim other = PageTests.Fill(2, 2, DataTests.Slide(0, "Elsewhere"))
        ' An item of module 2 opened through module 1, and an id with no row, both send the
        ' browser back to the module's page.
        For Each itemId As Integer In {other(0).ItemId, 999999}
            Dim response As HttpResponseMessage = client.GetAsync(EditPage(1, "&ItemId=" & itemId)).Result
            Assert.Equal("/Default.aspx?tabid=1", response.Headers.Location.OriginalString)
        Next
    End Sub

    <Fact>
    Public Sub GridDeletesAndMovesSlidesBySwappingTheirOrder()
        Dim slides = PageTests.Fill(1, 1, DataTests.Slide(0, "A"), DataTests.Slide(0, "B"), DataTests.Slide(0, "C"))
        ' Lists the image slides' titles in Order sequence, which is the order shown.
        Dim titles As Func(Of String) = Function() String.Join(",", controller.GetpsSlideRotators(1, 1).ConvertAll(Function(s) s.Title))

        ' Row 2 is C; moving it up swaps it with B, and the grid redirects to the plain edit page.
        Assert.Equal(EditPage(1), ClickRow(1, 2, "btnUp"))
        Assert.Equal("A,C,B", titles())
        ClickRow(1, 0, "btnDown")
        Assert.Equal("C,A,B", titles())
        ' The three slides still hold the same Order values between them, so a move swaps two
        ' slides' values rather than renumbering.
        Assert.Equal({slides(0).Order, slides(1).Order, slides(2).Order}, controller.GetpsSlideRotators(1, 1).ConvertAll(Function(s) s.Order).ToArray())
        ' Row 1 is now A, so deleting it leaves C,B.
        ClickRow(1, 1, "btnDelete")
        Assert.Equal("C,B", titles())
    End Sub

    <Fact>
    Public Sub ButtonLayoutSaveWritesTheButtonStylesheet()
        DataTests.Clear(3)
        PostBack(EditPage(3), "ctr3$tbxTitle", "Button", "ctr3$ctlFile$Url", "FileID=1", "ctr3$ctlButtonBG$Url", "FileID=3", "ctr3$ctlButtonHoverBG$Url", "FileID=2",
                 "ctr3$tbxThumbColour", "#112233", "ctr3$tbxThumbHoverColour", "#445566", "ctr3$tbxThumbTextColour", "#778899",
                 "ctr3$tbxThumbTextHoverColour", "#AABBCC", "__EVENTTARGET", "ctr3$cmdUpdate")
        ' A button's id is psImg, the module id, an underscore and the ItemId, so item 42 of
        ' module 3 would be psImg3_42.
        Dim id As String = "psImg3_" & controller.GetpsSlideRotators(3, 3).Single().ItemId
        ' Saving is expected to write a stylesheet named after the module id in the interactive
        ' template folder; FileID=3 and FileID=2 appear in it as slide3.png and slide2.png.
        Dim css As String = PageTests.GetPage("DesktopModules/psSlideRotator/templates/interactive/3_button_styles.css")
        Assert.Contains("#" & id & "{background-image:url('/Portals/0/Images/slide3.png');background-color:#112233;}", css)
        Assert.Contains("#" & id & " h2{color:#778899;}", css)
        ' The hover rule marks its colour and image !important so they win over the button's
        ' normal rule.
        Assert.Contains("." & id & "_hover{cursor:pointer;background-color:#445566 !important;background-image:url('/Portals/0/Images/slide2.png') !important;}", css)
        Assert.Contains(".active-" & id & " h2{color:#AABBCC !important;}", css)
        Assert.Contains("jQuery('#ctr3_tbxThumbColour').attachColorPicker();", PageTests.GetPage(EditPage(3)))
    End Sub

    <Fact>
    Public Sub CancelAndReturnGoBackToThePage()
        ' Both buttons post back and redirect to the module's page.
        For Each button As String In {"ctr1$cmdCancel", "ctr1$cmdReturn"}
            Assert.Equal("/Default.aspx?tabid=1", PostBack(EditPage(1), "__EVENTTARGET", button))
        Next
    End Sub

End Class
