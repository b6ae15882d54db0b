' Business layer for slide records. Reads turn provider data readers into PSimageRotatorInfo
' objects through CBO, and add, update and delete unpack an info object into the matching
' DataProvider.Instance call. The IPortable pair lets a module's slides be exported to XML and
' imported into another module. Export writes each slide's fields as XML-encoded elements, and
' import reads the same element names back and adds each slide as a new record owned by the
' importing user.
Imports System
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.HttpContext
Imports DotNetNuke
Imports DotNetNuke.Common
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Entities.Modules
Imports DotNetNuke.Framework
Imports DotNetNuke.Services.Exceptions
Imports System.Text
Imports DotNetNuke.Services.Search
Imports System.xml

Public Class PSimageRotatorController
    Implements IPortable

#Region " Public Methods "

    ''' <summary>
    ''' CBO maps reader columns onto properties of the same name, making one object per row; no rows
    ''' gives an empty list.
    ''' </summary>
    Public Function GetpsSlideRotators(ByVal ModuleId As Integer, ByVal ContentType As Integer) As List(Of PSimageRotatorInfo)

        Return CBO.FillCollection(Of PSimageRotatorInfo)(DataProvider.Instance().GetpsSlideRotators(ModuleId, ContentType))

    End Function

    Public Function GetpsSlideRotator(ByVal ModuleId As Integer, ByVal ItemId As Integer) As PSimageRotatorInfo

        ' FillObject returns Nothing when the reader has no row, so an unknown ItemId yields
        ' Nothing rather than an error.
        Return CType(CBO.FillObject(DataProvider.Instance().GetpsSlideRotator(ModuleId, ItemId), GetType(PSimageRotatorInfo)), PSimageRotatorInfo)

    End Function

    Public Sub AddPSimageRotator(ByVal objpsSlideRotator As PSimageRotatorInfo)

        ' ItemId is not sent; CreatedByUser supplies the provider's UserId argument.
        DataProvider.Instance().AddpsSlideRotator(objpsSlideRotator.ModuleId, objpsSlideRotator.FileURL, objpsSlideRotator.Title, objpsSlideRotator.AltText, objpsSlideRotator.HTML, objpsSlideRotator.Order, objpsSlideRotator.LinkURL, objpsSlideRotator.LinkType, objpsSlideRotator.ContentType, objpsSlideRotator.CreatedByUser, objpsSlideRotator.ThumbFileURL, objpsSlideRotator.ButtonFileURL, objpsSlideRotator.ButtonOnFileURL, objpsSlideRotator.ButtonHexColour, objpsSlideRotator.ButtonOnHexColour, objpsSlideRotator.ButtonTextHexColour, objpsSlideRotator.ButtonTextOnHexColour)

    End Sub

    Public Sub UpdatepsSlideRotator(ByVal objpsSlideRotator As PSimageRotatorInfo)

        ' Order goes before Title here to follow the update signature, which orders its arguments
        ' differently from add.
        DataProvider.Instance().UpdatepsSlideRotator(objpsSlideRotator.ModuleId, objpsSlideRotator.ItemId, objpsSlideRotator.FileURL, objpsSlideRotator.Order, objpsSlideRotator.Title, objpsSlideRotator.AltText, objpsSlideRotator.HTML, objpsSlideRotator.LinkURL, objpsSlideRotator.LinkType, objpsSlideRotator.ContentType, objpsSlideRotator.CreatedByUser, objpsSlideRotator.ThumbFileURL, objpsSlideRotator.ButtonFileURL, objpsSlideRotator.ButtonOnFileURL, objpsSlideRotator.ButtonHexColour, objpsSlideRotator.ButtonOnHexColour, objpsSlideRotator.ButtonTextHexColour, objpsSlideRotator.ButtonTextOnHexColour)

    End Sub

    Public Sub DeletepsSlideRotator(ByVal ModuleId As Integer, ByVal ItemId As Integer)

        DataProvider.Instance().DeletepsSlideRotator(ModuleId, ItemId)

    End Sub

#End Region

#Region " Optional Interfaces "

    ''' <summary>
    ''' Returns "" when the module has no slides. Otherwise it emits one PSimageRotator element
    ''' per slide, in provider order.
    ''' </summary>
    Public Function ExportModule(ByVal ModuleID As Integer) As String Implements IPortable.ExportModule
        Dim strXML As String = ""

        ' Asks for ContentType 0; the provider decides which slides that covers.
        Dim colpsSlideRotators As List(Of PSimageRotatorInfo) = GetpsSlideRotators(ModuleID, 0)
        If colpsSlideRotators.Count <> 0 Then
            strXML += "<PSimageRotators>"

            For Each objpsSlideRotator As PSimageRotatorInfo In colpsSlideRotators
                strXML += "<PSimageRotator>"
                strXML += "<title>" & XmlUtils.XMLEncode(objpsSlideRotator.Title) & "</title>"
                strXML += "<alttext>" & XmlUtils.XMLEncode(objpsSlideRotator.AltText) & "</alttext>"
                strXML += "<fileurl>" & XmlUtils.XMLEncode(objpsSlideRotator.FileURL) & "</fileurl>"
                ' Order and ContentType are written with CStr and read back with CInt in
                ' ImportModule, so they round-trip as decimal text.
                strXML += "<order>" & XmlUtils.XMLEncode(CStr(objpsSlideRotator.Order)) & "</order>"
                ' HTML alone passes through stripNonValidXMLCharacters before encoding; the other
                ' fields are only encoded.
                strXML += "<html>" & XmlUtils.XMLEncode(stripNonValidXMLCharacters(objpsSlideRotator.HTML)) & "</html>"
                strXML += "<linkurl>" & XmlUtils.XMLEncode(objpsSlideRotator.LinkURL) & "</linkurl>"
                strXML += "<linktype>" & XmlUtils.XMLEncode(objpsSlideRotator.LinkType) & "</linktype>"
                strXML += "<contenttype>" & XmlUtils.XMLEncode(CStr(objpsSlideRotator.ContentType)) & "</contenttype>"

                ' Each element name here must match what ImportModule selects, or that import
                ' throws on the missing node.
                strXML += "<thumburl>" & XmlUtils.XMLEncode(objpsSlideRotator.ThumbFileURL) & "</thumburl>"
                strXML += "<buttonbg>" & XmlUtils.XMLEncode(objpsSlideRotator.ButtonFileURL) & "</buttonbg>"
                strXML += "<buttonbghov>" & XmlUtils.XMLEncode(objpsSlideRotator.ButtonOnFileURL) & "</buttonbghov>"
                strXML += "<buttonbgcol>" & XmlUtils.XMLEncode(objpsSlideRotator.ButtonHexColour) & "</buttonbgcol>"
                strXML += "<buttonbgcolhov>" & XmlUtils.XMLEncode(objpsSlideRotator.ButtonOnHexColour) & "</buttonbgcolhov>"
                strXML += "<buttontextcol>" & XmlUtils.XMLEncode(objpsSlideRotator.ButtonTextHexColour) & "</buttontextcol>"
                strXML += "<buttontexthovcol>" & XmlUtils.XMLEncode(objpsSlideRotator.ButtonTextOnHexColour) & "</buttontexthovcol>"

                strXML += "</PSimageRotator>"
            Next

            strXML += "</PSimageRotators>"
        End If

        Return strXML

    End Function

    ''' <summary>
    ''' Keeps tab, LF, CR, 0x20 through 0xD7FF, 0xE000 through 0xFFFD and surrogate pairs (0x10000
    ''' through 0x10FFFF), and drops every other character. For example, "a" &amp; ChrW(1) &amp;
    ''' "b" becomes "ab". Nothing or empty input returns "".
    ''' </summary>
    Public Function stripNonValidXMLCharacters(ByVal textIn As String) As String
        'from http://www.topxml.com/code/rules_for_xml_characters_prolog_14.asp

        Dim textOut As New StringBuilder()
        Dim current As Char
        Dim codepoint As Integer

        If textIn Is Nothing OrElse textIn = [String].Empty Then
            Return [String].Empty
        Else
            For i As Integer = 0 To textIn.Length - 1
                current = textIn.Chars(i)
                ' A lone surrogate keeps its 0xD800 to 0xDFFF unit value, which sits outside every
                ' kept range. It is dropped and never reaches ConvertFromUtf32.
                codepoint = AscW(current)
                ' Example: U+1F600 arrives as two chars at i and i+1. ConvertToUtf32 gives
                ' 0x1F600, and the extra increment makes the loop resume at i+2.
                If Char.IsSurrogatePair(textIn, i) Then
                    codepoint = Char.ConvertToUtf32(textIn, i)
                    i += 1
                End If

                If (codepoint = &H9) OrElse (codepoint = &HA) OrElse (codepoint = &HD) OrElse ((codepoint >= &H20) AndAlso (codepoint <= &HD7FF)) OrElse ((codepoint >= &HE000) AndAlso (codepoint <= &HFFFD)) OrElse ((codepoint >= &H10000) AndAlso (codepoint <= &H10FFFF)) Then
                    ' Code points above 0xFFFF come back as two chars, so a kept pair is written
                    ' whole.
                    textOut.Append(Char.ConvertFromUtf32(codepoint))
                End If
            Next
        End If

        Return textOut.ToString()

    End Function

    Public Sub ImportModule(ByVal ModuleID As Integer, ByVal Content As String, ByVal Version As String, ByVal UserId As Integer) Implements IPortable.ImportModule
        ' GetContent returns the PSimageRotators node, and each PSimageRotator child under it
        ' becomes a new slide in this module.
        Dim xmlpsSlideRotators As XmlNode = Globals.GetContent(Content, "PSimageRotators")
        Dim xmlpsSlideRotator As XmlNode
        For Each xmlpsSlideRotator In xmlpsSlideRotators.SelectNodes("PSimageRotator")
            Dim objpsSlideRotator As New PSimageRotatorInfo
            objpsSlideRotator.ModuleId = ModuleID
            ' Every field element must exist. A missing one makes SelectSingleNode return Nothing,
            ' so reading InnerText throws and ends the import; slides already added stay.
            objpsSlideRotator.Title = xmlpsSlideRotator.SelectSingleNode("title").InnerText
            objpsSlideRotator.AltText = xmlpsSlideRotator.SelectSingleNode("alttext").InnerText
            objpsSlideRotator.FileURL = xmlpsSlideRotator.SelectSingleNode("fileurl").InnerText
            ' CInt throws on non-numeric text, with the same effect.
            objpsSlideRotator.Order = CInt(xmlpsSlideRotator.SelectSingleNode("order").InnerText)
            objpsSlideRotator.HTML = xmlpsSlideRotator.SelectSingleNode("html").InnerText
            objpsSlideRotator.LinkURL = xmlpsSlideRotator.SelectSingleNode("linkurl").InnerText
            objpsSlideRotator.LinkType = xmlpsSlideRotator.SelectSingleNode("linktype").InnerText
            objpsSlideRotator.ContentType = CInt(xmlpsSlideRotator.SelectSingleNode("contenttype").InnerText)
            objpsSlideRotator.ThumbFileURL = xmlpsSlideRotator.SelectSingleNode("thumburl").InnerText
            objpsSlideRotator.ButtonFileURL = xmlpsSlideRotator.SelectSingleNode("buttonbg").InnerText
            objpsSlideRotator.ButtonOnFileURL = xmlpsSlideRotator.SelectSingleNode("buttonbghov").InnerText
            objpsSlideRotator.ButtonHexColour = xmlpsSlideRotator.SelectSingleNode("buttonbgcol").InnerText
            objpsSlideRotator.ButtonOnHexColour = xmlpsSlideRotator.SelectSingleNode("buttonbgcolhov").InnerText
            objpsSlideRotator.ButtonTextHexColour = xmlpsSlideRotator.SelectSingleNode("buttontextcol").InnerText
            objpsSlideRotator.ButtonTextOnHexColour = xmlpsSlideRotator.SelectSingleNode("buttontexthovcol").InnerText
            ' Imported slides are credited to the importing user. No ItemId is carried over, since
            ' export never writes one.
            objpsSlideRotator.CreatedByUser = UserId
            AddPSimageRotator(objpsSlideRotator)
        Next
    End Sub


#End Region

End Class
