Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Entities.Modules
Imports Xunit

' Data layer, export and import through the controller, against the stand-in DNN database.
Public Class DataTests

    ''' <summary>
    ''' Exercises the module's controller directly against the database, outside the Site
    ''' collection, on module ids 101 to 109, away from the seeded tabs 1 to 6. Each test empties
    ''' its modules through Clear, adds slides built by Slide and reads them back through the
    ''' getters to check export and import, updates, content-type filtering, ordering and file path
    ''' resolution. Slide and Clear are Friend Shared so the HTTP test classes reuse them to seed
    ''' their modules.
    ''' </summary>
    Private ReadOnly controller As New PSimageRotatorController

    ''' <summary>
    ''' Every field is filled and the text fields derive from the title so rows can be told apart
    ''' after a round trip; title "one" gives AltText "alt one" and HTML "&lt;p&gt;one&lt;/p&gt;".
    ''' Order and ItemId stay unset for the database to assign.
    ''' </summary>
    Friend Shared Function Slide(ByVal moduleId As Integer, ByVal title As String, Optional ByVal contentType As Integer = 1) As PSimageRotatorInfo
        Return New PSimageRotatorInfo With {.ModuleId = moduleId, .Title = title, .FileURL = "FileID=1", .AltText = "alt " & title,
            .HTML = "<p>" & title & "</p>", .LinkURL = "http://example.org/" & title, .LinkType = "U", .ContentType = contentType,
            .CreatedByUser = 1, .ThumbFileURL = "FileID=2", .ButtonFileURL = "b", .ButtonOnFileURL = "bo", .ButtonHexColour = "#111111",
            .ButtonOnHexColour = "#222222", .ButtonTextHexColour = "#333333", .ButtonTextOnHexColour = "#444444"}
    End Function

    ''' <summary>
    ''' Content type 0 lists slides of every type, so all of the module's rows are deleted; the list
    ''' is read in full before the first delete.
    ''' </summary>
    Friend Shared Sub Clear(ByVal moduleId As Integer)
        Dim controller As New PSimageRotatorController
        For Each s As PSimageRotatorInfo In controller.GetpsSlideRotators(moduleId, 0)
            controller.DeletepsSlideRotator(moduleId, s.ItemId)
        Next
    End Sub

    <Fact>
    Public Sub ExportedSlidesImportIntoAnotherModuleWithEveryField()
        Clear(101) : Clear(102)
        controller.AddPSimageRotator(Slide(101, "first"))
        controller.AddPSimageRotator(Slide(101, "second & <more>"))
        ' The second title holds & and <, so the export has to escape them for the import to read
        ' them back unchanged.
        Dim xml As String = controller.ExportModule(101)
        Assert.Contains("<title>first</title>", xml)

        controller.ImportModule(102, xml, "01.00.00", 1)

        ' Both lists come back sorted by Order, so original(i) and imported(i) pair up only if the
        ' import keeps each slide's Order.
        Dim original = controller.GetpsSlideRotators(101, 0)
        Dim imported = controller.GetpsSlideRotators(102, 0)
        Assert.Equal(2, imported.Count)
        For i As Integer = 0 To 1
            ' ItemId and ModuleId are left out because they differ between the two modules' rows;
            ' the resolved FilePath and ThumbFilePath are compared too.
            For Each name As String In {"Title", "FileURL", "AltText", "HTML", "Order", "LinkURL", "LinkType", "ContentType", "ThumbFileURL", "ButtonFileURL", "ButtonOnFileURL", "ButtonHexColour", "ButtonOnHexColour", "ButtonTextHexColour", "ButtonTextOnHexColour", "FilePath", "ThumbFilePath"}
                Dim prop = GetType(PSimageRotatorInfo).GetProperty(name)
                Assert.Equal(prop.GetValue(original(i)), prop.GetValue(imported(i)))
            Next
        Next
    End Sub

    <Fact>
    Public Sub AddGetUpdateDelete()
        Clear(103)
        controller.AddPSimageRotator(Slide(103, "one"))
        ' The module was just cleared, so index 0 is the only image slide and gives the ItemId the
        ' database assigned.
        Dim added As PSimageRotatorInfo = controller.GetpsSlideRotators(103, 1)(0)
        Dim loaded As PSimageRotatorInfo = controller.GetpsSlideRotator(103, added.ItemId)
        Assert.Equal("one", loaded.Title)
        ' CreatedByUser 1 from Slide is expected to resolve to the seeded user named Host Account.
        Assert.Equal("Host Account", loaded.CreatedByUserName)

        loaded.Title = "renamed"
        loaded.Order = 7
        controller.UpdatepsSlideRotator(loaded)
        Dim updated As PSimageRotatorInfo = controller.GetpsSlideRotator(103, added.ItemId)
        Assert.Equal("renamed", updated.Title)
        Assert.Equal(7, updated.Order)
        Assert.Equal("alt one", updated.AltText)

        ' The same ItemId under another module id returns Nothing, so the lookup is scoped by
        ' module as well as by item.
        Assert.Null(controller.GetpsSlideRotator(104, added.ItemId))
        controller.DeletepsSlideRotator(103, added.ItemId)
        Assert.Null(controller.GetpsSlideRotator(103, added.ItemId))
    End Sub

    <Fact>
    Public Sub ListFiltersByContentTypeAndOrdersByOrderWithNewSlidesLast()
        Clear(105)
        ' Only the HTML slide gets an explicit Order of 5; the two image slides are expected to be
        ' numbered after the highest existing one, giving 6 and 7.
        Dim first = Slide(105, "html", 2) : first.Order = 5
        controller.AddPSimageRotator(first)
        controller.AddPSimageRotator(Slide(105, "image"))
        controller.AddPSimageRotator(Slide(105, "image2"))

        Dim all = controller.GetpsSlideRotators(105, 0)
        Assert.Equal({"html", "image", "image2"}, all.ConvertAll(Function(s) s.Title).ToArray())
        Assert.Equal({5, 6, 7}, all.ConvertAll(Function(s) s.Order).ToArray())
        Assert.Equal({"image", "image2"}, controller.GetpsSlideRotators(105, 1).ConvertAll(Function(s) s.Title).ToArray())
        Assert.Equal("html", controller.GetpsSlideRotators(105, 2).Single().Title)
    End Sub

    <Fact>
    Public Sub FileIdUrlsResolveToPortalPathsAndOtherUrlsToNothing()
        Clear(106)
        controller.AddPSimageRotator(Slide(106, "file"))
        ' File id 999999 has no file behind it and an http URL is not a FileID reference, so both
        ' paths are expected to be Nothing.
        Dim s = Slide(106, "other") : s.FileURL = "FileID=999999" : s.ThumbFileURL = "http://example.org/t.png"
        controller.AddPSimageRotator(s)
        Dim loaded = controller.GetpsSlideRotators(106, 1)
        Assert.Equal("Portals/0/Images/slide1.png", loaded(0).FilePath)
        Assert.Equal("Portals/0/Images/slide2.png", loaded(0).ThumbFilePath)
        Assert.Null(loaded(1).FilePath)
        Assert.Null(loaded(1).ThumbFilePath)
    End Sub

    <Fact>
    Public Sub ExportOfAnEmptyModuleIsEmpty()
        Clear(107)
        ' An empty module exports as the empty string, not as an empty root element.
        Assert.Equal("", controller.ExportModule(107))
    End Sub

    <Fact>
    Public Sub ImportOfXmlLackingAnElementFails()
        Clear(108) : Clear(109)
        controller.AddPSimageRotator(Slide(109, "source"))
        ' This XML lacks the other elements the import reads, which surfaces as a
        ' NullReferenceException.
        Dim xml As String = "<PSimageRotators><PSimageRotator><title>t</title><alttext>a</alttext></PSimageRotator></PSimageRotators>"
        Assert.Throws(Of NullReferenceException)(Sub() controller.ImportModule(108, xml, "01.00.00", 1))
        ' The single slide of the cleared module 109 is expected to be numbered 1, so the export
        ' holds <order>1</order>; an order of x fails the conversion.
        Assert.Throws(Of InvalidCastException)(Sub() controller.ImportModule(108, controller.ExportModule(109).Replace("<order>1</order>", "<order>x</order>"), "01.00.00", 1))
        ' Neither failed import leaves a row in module 108.
        Assert.Empty(controller.GetpsSlideRotators(108, 0))
    End Sub

    <Fact>
    Public Sub StripNonValidXmlCharactersKeepsOnlyXmlCharacters()
        ' Both sides of each boundary are checked: characters 1 and 1F go while tab, LF and CR
        ' stay; D7FF and E000 stay around the dropped surrogate D800; FFFD stays and FFFE goes.
        Assert.Equal("ab" & vbTab & vbLf & vbCr & ChrW(&HD7FF) & ChrW(&HE000) & ChrW(&HFFFD), controller.stripNonValidXMLCharacters("a" & ChrW(1) & "b" & vbTab & vbLf & vbCr & ChrW(&H1F) & ChrW(&HD7FF) & ChrW(&HD800) & ChrW(&HE000) & ChrW(&HFFFD) & ChrW(&HFFFE)))
        Assert.Equal("", controller.stripNonValidXMLCharacters(Nothing))
        Assert.Equal("", controller.stripNonValidXMLCharacters(""))
    End Sub

    <Fact>
    Public Sub ProviderIsMadeOnceFromConfigurationWithQualifierAndOwnerSeparators()
        ' Instance is expected to return one SqlDataProvider and hand back the same object on the
        ' next call.
        Dim provider As SqlDataProvider = Assert.IsType(Of SqlDataProvider)(DataProvider.Instance())
        Assert.Same(provider, DataProvider.Instance())
        ' Each value is expected to end in its separator, an underscore for the qualifier and a
        ' dot for the owner.
        Assert.Equal("dnn_", provider.ObjectQualifier)
        Assert.Equal("dnn.", provider.DatabaseOwner)
        Assert.Equal("Server=127.0.0.1;Port=3307;Database=dnn;User ID=dnn;Password=dnn", provider.ConnectionString)
    End Sub

End Class
