Imports System.Text.RegularExpressions
Imports Xunit

' The template layouts (ContentType 3-5) of the seeded modules on tabs 3-5, over HTTP.
<Collection("Site")>
Public Class TemplateTests

    ''' <summary>
    ''' Renders the three template layouts, interactive buttons, FlexSlider and a full-screen cycle,
    ''' on tabs 3 to 5, each seeded by ThreeSlides into the module of the same id with the layout's
    ''' content type. ThreeSlides varies the slides so the templates' branches show: the second has
    ''' no thumbnail and the third links to tab 2. Each test first checks through
    ''' AssertEveryMarkerReplaced that no template marker survives, then matches the layout's
    ''' markup, scripts and stylesheets.
    ''' </summary>
    Private Shared Function ThreeSlides(ByVal moduleId As Integer, ByVal contentType As Integer) As List(Of PSimageRotatorInfo)
        Dim slides As PSimageRotatorInfo() = {DataTests.Slide(0, "One"), DataTests.Slide(0, "Two"), DataTests.Slide(0, "Three")}
        slides(1).ThumbFileURL = ""
        slides(2).LinkURL = "2" : slides(2).LinkType = "T"
        Return PageTests.Fill(moduleId, contentType, slides)
    End Function

    Private Shared Sub AssertEveryMarkerReplaced(ByVal html As String)
        Assert.DoesNotContain("[PS:", html)
        ' Bracketed markers count only when quoted or after ": ", so other bracketed upper-case
        ' text in the page is not flagged.
        Assert.DoesNotMatch("'\[[A-Z]+\]'|: \[[A-Z]+\]", html)
    End Sub

    <Fact>
    Public Sub InteractiveLayoutRendersAButtonAndAnImagePerSlide()
        Dim slides = ThreeSlides(3, 3)
        Dim html As String = PageTests.GetPage("Default.aspx?tabid=3")
        AssertEveryMarkerReplaced(html)

        Dim ids = slides.ConvertAll(Function(s) "psImg3_" & s.ItemId)
        ' The first and last buttons carry extra classes; the middle one keeps a trailing space
        ' after psSlideBtn.
        Assert.Matches("<li id=""" & ids(0) & """ class=""psSlideBtn psSlideBtnFirst""", html)
        Assert.Matches("<li id=""" & ids(1) & """ class=""psSlideBtn """, html)
        Assert.Matches("<li id=""" & ids(2) & """ class=""psSlideBtn psSlideBtnLast""", html)
        ' The second slide has no thumbnail, so its image gets psThumbImg; the first shows
        ' slide2.png from its FileID=2 thumbnail.
        Assert.Matches("<li id=""" & ids(1) & """[^>]*>\s*<img class=""psSlideBtnThumb psThumbImg""", html)
        Assert.Matches("<li id=""" & ids(0) & """[^>]*>\s*<img class=""psSlideBtnThumb "" src=""/Portals/0/Images/slide2.png""", html)
        Assert.Contains("<h2>Three</h2>", html)
        ' The large image shows the last slide's title as its alt text, with slide1.png from
        ' FileID=1.
        Assert.Contains("<img src='/Portals/0/Images/slide1.png' id='psImg3' alt='Three' />", html)
        Assert.Contains("href=""/DesktopModules/psSlideRotator/templates/interactive/3_button_styles.css""", html)
    End Sub

    <Fact>
    Public Sub FlexSliderRendersAnItemPerSlideWithModuleIds()
        Dim slides = ThreeSlides(4, 4)
        Dim html As String = PageTests.GetPage("Default.aspx?tabid=4")
        AssertEveryMarkerReplaced(html)

        For Each s As PSimageRotatorInfo In slides
            ' LinkURLFlexSlider is escaped because a link holds regex characters such as ? and the
            ' dot.
            Assert.Matches("<li id=""psImg4_" & s.ItemId & """>\s*<a href=""" & Regex.Escape(s.LinkURLFlexSlider) & """><img src=""/Portals/0/Images/slide1.png"" alt=""" & s.Title & """", html)
        Next
        ' The third slide's tab link renders as /Default.aspx?tabid=2.
        Assert.Contains("<a href=""/Default.aspx?tabid=2"">", html)
        Assert.Contains("jQuery('#psFlex4').flexslider(", html)
        Assert.Contains("<script async src=""/DesktopModules/psSlideRotator/templates/flexslider/jquery.flexslider-min.js""", html)
    End Sub

    <Fact>
    Public Sub FullScreenCycleFillsItsScriptFromTheSettings()
        ThreeSlides(5, 5)
        Dim html As String = PageTests.GetPage("Default.aspx?tabid=5")
        AssertEveryMarkerReplaced(html)

        ' Each of the three slides becomes a psCycleSlide div showing slide1.png, the FileID=1
        ' image Slide gives by default.
        Assert.Equal(3, Regex.Matches(html, "<div class=""psCycleSlide "">\s*<img src=""/Portals/0/Images/slide1.png""").Count)
        ' The script is picked by its maximage call inside a jQuery ready wrapper, up to the
        ' closing tag.
        Dim script As String = Regex.Match(html, "<script type=""text/javascript"">\s*jQuery\(function \(\$\) \{[\s\S]*?maximage[\s\S]*?</script>").Value
        Assert.Contains("$('#ctr5_pnlPSImgRotImages .psCycleMaximage').maximage(", script)
        Assert.Contains("fx: 'fade'", script)
        Assert.Contains("timeout: 4000", script)
        For Each src As String In {"templates/fullscreen/jquery.cycle.all.min.js", "scripts/jquery.maximage.min.js", "scripts/jquery.easing.1.3.js"}
            Assert.Contains("<script src=""/DesktopModules/psSlideRotator/" & src & """", html)
        Next
        Assert.Contains("href=""/DesktopModules/psSlideRotator/templates/fullscreen/jquery.maximage.css""", html)
    End Sub

End Class
