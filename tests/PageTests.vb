Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

' The module in the started host site (stubs/host.sh), read over HTTP as a browser reads it.
' The site's test classes share one collection, so they run one at a time over the seeded modules.
<Collection("Site")>
Public Class PageTests

    ''' <summary>
    ''' Reads the module's pages from the running site over HTTP and checks the markup of each
    ''' display mode: image slides with links and overlays, HTML slides, the responsive layout, the
    ''' Add content action, and export and import through the site's own pages. Fill replaces a
    ''' module's slides through the controller before a page is read, so each test sees only the
    ''' slides it set up. GetPage, FormFields and Fill are shared with the edit and template tests.
    ''' </summary>
    Private Shared ReadOnly client As New HttpClient With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}
    Private ReadOnly controller As New PSimageRotatorController

    ''' <summary>
    ''' The body is read first so a failed status shows the page in the message; a page containing
    ''' dnnFormError fails even with a success status.
    ''' </summary>
    Friend Shared Function GetPage(ByVal url As String) As String
        Dim response As HttpResponseMessage = client.GetAsync(url).Result
        Dim html As String = response.Content.ReadAsStringAsync().Result
        Assert.True(response.IsSuccessStatusCode, html)
        Assert.DoesNotContain("dnnFormError", html)
        Return html
    End Function

    ''' <summary>The fields a browser posts with the page's form: inputs (but image buttons) and text areas.</summary>
    Friend Shared Function FormFields(ByVal html As String) As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        ' Only double-quoted name="value" attributes are read from each input tag.
        For Each input As Match In Regex.Matches(html, "<input ([^>]*)>")
            Dim attributes As New Dictionary(Of String, String)
            For Each attribute As Match In Regex.Matches(input.Groups(1).Value, "(\w+)=""([^""]*)""")
                ' Values are HTML-decoded so the post carries the text a browser would send, such
                ' as & for &amp;.
                attributes(attribute.Groups(1).Value) = Net.WebUtility.HtmlDecode(attribute.Groups(2).Value)
            Next
            ' Image buttons are skipped because a browser posts them only when clicked, as name.x
            ' and name.y, which ClickRow supplies; an input without a value posts an empty string.
            If attributes.ContainsKey("name") AndAlso attributes("type") <> "image" Then fields(attributes("name")) = If(attributes.ContainsKey("value"), attributes("value"), "")
        Next
        ' One line break after the opening tag is dropped, as a browser drops a leading newline
        ' from a textarea.
        For Each area As Match In Regex.Matches(html, "<textarea[^>]* name=""([^""]*)""[^>]*>\r?\n?([\s\S]*?)</textarea>")
            fields(area.Groups(1).Value) = Net.WebUtility.HtmlDecode(area.Groups(2).Value)
        Next
        Return fields
    End Function

    ''' <summary>
    ''' Each slide is given the module id and content type, so callers can build slides for module
    ''' 0; the list is read back so it carries the ItemId and Order the database assigned.
    ''' </summary>
    Friend Shared Function Fill(ByVal moduleId As Integer, ByVal contentType As Integer, ByVal ParamArray slides() As PSimageRotatorInfo) As List(Of PSimageRotatorInfo)
        DataTests.Clear(moduleId)
        For Each s As PSimageRotatorInfo In slides
            s.ModuleId = moduleId
            s.ContentType = contentType
            ' Call lets the statement begin with New.
            Call New PSimageRotatorController().AddPSimageRotator(s)
        Next
        Return New PSimageRotatorController().GetpsSlideRotators(moduleId, contentType)
    End Function

    ''' <summary>
    ''' Link types T, U and F pair with a LinkURL holding a tab id, a full URL or a FileID
    ''' reference; the image show test uses each of them.
    ''' </summary>
    Private Shared Function Linked(ByVal title As String, ByVal linkUrl As String, ByVal linkType As String, ByVal fileUrl As String) As PSimageRotatorInfo
        Dim s As PSimageRotatorInfo = DataTests.Slide(0, title)
        s.LinkURL = linkUrl : s.LinkType = linkType : s.FileURL = fileUrl
        Return s
    End Function

    ''' <summary>The cycle script of the page, with every marker of scripts/functions.js replaced.</summary>
    Private Shared Function CycleScript(ByVal html As String, ByVal controlId As String) As String
        ' Takes the jQuery ready script whose first call is cycle on the given panel, up to the
        ' nearest closing script tag.
        Dim script As String = Regex.Match(html, "<script type=""text/javascript"">\s*jQuery\(function \(\$\) \{\s*\$\('#" & controlId & "'\)\.cycle[\s\S]*?</script>").Value
        Assert.NotEqual("", script)
        ' A bracketed upper-case marker left in the script means a placeholder was not
        ' substituted.
        Assert.DoesNotMatch("\[[A-Z]+\]", script)
        Return script
    End Function

    <Fact>
    Public Sub ImageShowRendersSlidesWithOverlayLinksAndCycleScript()
        Fill(1, 1, Linked("Page slide", "2", "T", "FileID=1"), Linked("Url slide", "http://example.org/", "U", "FileID=2"),
             Linked("File slide", "FileID=3", "F", "FileID=3"), Linked("Plain slide", "", "", "FileID=1"))
        Dim html As String = GetPage("Default.aspx?tabid=1")

        ' The tab link renders as a page URL with no target, URL and file links open a new window,
        ' and the unlinked slide shows its title in a label.
        Assert.Matches("href=""/Default.aspx\?tabid=2""[^>]*>Page slide</a>", html)
        Assert.Matches("href=""http://example.org/"" target=""_blank""[^>]*>Url slide</a>", html)
        Assert.Matches("href=""/Portals/0/Images/slide3.png"" target=""_blank""[^>]*>File slide</a>", html)
        Assert.Matches("<span id=""[^""]*lblTitle[^""]*"">Plain slide</span>", html)
        ' Image sources are relative, while the file link before them is rooted at /Portals.
        Assert.Contains("src=""Portals/0/Images/slide2.png"" alt=""alt Url slide""", html)
        Assert.Matches("class=""psAltTextCon"" style=""position:absolute;bottom:0px;left:0px;min-height:60px;height:60px;""", html)
        ' Only the first of the four slides carries psImgRotFirstImg; the other three have the
        ' bare class.
        Assert.Equal(1, Regex.Matches(html, "class=""ImageListDiv psImgRotFirstImg""").Count)
        Assert.Equal(3, Regex.Matches(html, "class=""ImageListDiv""").Count)

        Dim script As String = CycleScript(html, "ctr1_pnlPSImgRotImages")
        Assert.Contains("fx: 'fade'", script)
        Assert.Contains("timeout: 3000", script)
        Assert.Contains("pause: true", script)
        Assert.Contains("slideExpr: '.ImageListDiv'", script)
        ' Element ids are prefixed with the module's client id, ctr1 here.
        Assert.Contains("prev: '#ctr1_prev'", script)
        Assert.Contains("jQuery('#ctr1_pause').click(", script)
        Assert.Contains("<script src=""/DesktopModules/psSlideRotator/scripts/jquery.cycle.all.min.js""", html)
    End Sub

    <Fact>
    Public Sub HtmlShowRendersEachSlideAndItsCycleScript()
        Dim first As PSimageRotatorInfo = DataTests.Slide(0, "one") : first.HTML = "<h3>First</h3>"
        Dim second As PSimageRotatorInfo = DataTests.Slide(0, "two") : second.HTML = "<h3>Second</h3>"
        Fill(2, 2, first, second)
        Dim html As String = GetPage("Default.aspx?tabid=2")

        Assert.Matches("class=""psHTMLdiv psImgRotFirstImg"">\s*<h3>First</h3>", html)
        Assert.Matches("class=""psHTMLdiv"">\s*<h3>Second</h3>", html)
        Dim script As String = CycleScript(html, "ctr2_pnlPSImgRotImages")
        Assert.Contains("fx: 'scrollLeft'", script)
        Assert.Contains("slideExpr: '.psHTMLdiv'", script)
        ' The HTML show's prev selector is empty, so no previous button is wired.
        Assert.Contains("prev: ''", script)
    End Sub

    <Fact>
    Public Sub ResponsiveShowPutsThePlaceholderFirstAndTheOverlayInPercent()
        Fill(6, 1, Linked("Only", "", "", "FileID=1"), Linked("Second", "", "", "FileID=2"))
        Dim html As String = GetPage("Default.aspx?tabid=6")

        ' The responsive layout puts a dummy.gif placeholder before the first real slide.
        Assert.Matches("<div id=""[^""]*ImageListDiv[^""]*"">\s*<img[^>]*src=""desktopmodules/psSlideRotator/images/dummy.gif""", html)
        Assert.Matches("class=""ImageListDiv psImgRotFirstImg"">\s*<img[^>]*slide1.png", html)
        Assert.Contains("width:100%;max-width:100%;", html)
        ' The overlay is placed in percent, once for each of the two slides.
        Assert.Equal(2, Regex.Matches(html, "position:absolute;top:10%;").Count)
    End Sub

    <Fact>
    Public Sub EachModuleOffersAddContentOpeningTheEditScreen()
        For tab As Integer = 1 To 2
            ' The link's ampersands are HTML-encoded in the markup, hence &amp; in the expected
            ' string.
            Assert.Contains("<a class=""dnnModuleAction"" href=""/Default.aspx?tabid=" & tab & "&amp;ctl=EditItem&amp;mid=" & tab & """>Add content</a>", GetPage("Default.aspx?tabid=" & tab))
        Next
    End Sub

    <Fact>
    Public Sub ExportPageXmlImportsThroughTheImportPage()
        Dim slides = Fill(1, 1, Linked("Export one", "2", "T", "FileID=1"), Linked("Export two & more", "http://example.org/", "U", "FileID=2"))
        DataTests.Clear(2)
        Dim exportPage As String = GetPage("Default.aspx?tabid=1&mid=1&ctl=Export")
        ' The export page shows the XML HTML-encoded in a textarea, so it is decoded before being
        ' compared with the controller's own export.
        Dim xml As String = Net.WebUtility.HtmlDecode(Regex.Match(exportPage, "<textarea[^>]*>\s*([\s\S]*?)</textarea>").Groups(1).Value)
        Assert.Equal(controller.ExportModule(1), xml)

        Dim importPage As String = GetPage("Default.aspx?tabid=2&mid=2&ctl=Import")
        Dim form As Dictionary(Of String, String) = FormFields(importPage)
        ' The XML goes in the content field and cmdImport is posted as the clicked button.
        form("content") = xml : form("cmdImport") = "Import"
        Dim response As HttpResponseMessage = client.PostAsync("Default.aspx?tabid=2&mid=2&ctl=Import", New FormUrlEncodedContent(form)).Result
        Assert.True(response.IsSuccessStatusCode)

        Dim imported = controller.GetpsSlideRotators(2, 1)
        Assert.Equal(slides.ConvertAll(Function(s) s.Title), imported.ConvertAll(Function(s) s.Title))
        Assert.Equal(slides.ConvertAll(Function(s) s.LinkURL), imported.ConvertAll(Function(s) s.LinkURL))
        ' Module 2 is emptied again so the image slides imported into it do not stay behind.
        DataTests.Clear(2)
    End Sub

End Class
