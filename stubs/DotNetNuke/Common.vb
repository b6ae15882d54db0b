' Stand-in for DotNetNuke's common utilities (DotNetNuke.Common, DotNetNuke.Common.Utilities):
' URLs of the host site, connection string, null values, object hydration, cache and XML helpers.
Imports System.Configuration
Imports System.Reflection
Imports System.Runtime.Caching
Imports System.Web
Imports System.Xml
Imports DotNetNuke.Entities.Portals
Imports DotNetNuke.Services.FileSystem

Namespace DotNetNuke.Common

    Public Module Globals

        ''' <summary>The site's virtual root, "" when the site is at the server root.</summary>
        Public ReadOnly Property ApplicationPath() As String
            Get
                If HttpContext.Current Is Nothing Then Return ""
                Return HttpContext.Current.Request.ApplicationPath.TrimEnd("/"c)
            End Get
        End Property

        ''' <summary>The current page.</summary>
        Public Function NavigateURL() As String
            Return NavigateURL(PortalSettings.Current.ActiveTabId)
        End Function

        Public Function NavigateURL(ByVal tabId As Integer) As String
            Return NavigateURL(tabId, "")
        End Function

        Public Function NavigateURL(ByVal tabId As Integer, ByVal controlKey As String, ByVal ParamArray additionalParameters() As String) As String
            Dim url As String = ApplicationPath & "/Default.aspx?tabid=" & tabId
            If controlKey <> "" Then url &= "&ctl=" & controlKey
            For Each parameter As String In additionalParameters
                If parameter <> "" Then url &= "&" & parameter
            Next
            Return url
        End Function

        ''' <summary>Resolves a link as the URL control stores it: "FileID=n", a page id or a URL.</summary>
        Public Function LinkClick(ByVal link As String, ByVal tabId As Integer, ByVal moduleId As Integer) As String
            Dim pageId As Integer
            If link.StartsWith("FileID=", StringComparison.OrdinalIgnoreCase) Then
                Dim settings As PortalSettings = PortalSettings.Current
                Dim file As FileInfo = New FileController().GetFileById(CInt(link.Substring(7)), settings.PortalId)
                If file Is Nothing Then Return ""
                Return settings.HomeDirectory & file.Folder & file.FileName
            ElseIf Integer.TryParse(link, pageId) Then
                Return NavigateURL(pageId)
            End If
            Return link
        End Function

        ''' <summary>The element named contentType in the XML of an exported module.</summary>
        Public Function GetContent(ByVal content As String, ByVal contentType As String) As XmlNode
            Dim document As New XmlDocument()
            document.LoadXml(content)
            Return document.SelectSingleNode(contentType)
        End Function

    End Module

End Namespace

Namespace DotNetNuke.Common.Utilities

    Public Class Config

        Public Shared Function GetConnectionString() As String
            Dim setting As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("SiteSqlServer")
            If setting Is Nothing Then Return ""
            Return setting.ConnectionString
        End Function

    End Class

    Public Class Null

        Public Const NullInteger As Integer = -1

        Public Shared Function IsNull(ByVal field As Object) As Boolean
            If field Is Nothing OrElse TypeOf field Is DBNull Then Return True
            If TypeOf field Is Integer Then Return CInt(field) = NullInteger
            Return False
        End Function

        Public Shared Function GetNull(ByVal field As Object, ByVal dbNull As Object) As Object
            If IsNull(field) Then Return dbNull
            Return field
        End Function

    End Class

    ''' <summary>Fills objects from reader rows, each column into the property of the same name.</summary>
    Public Class CBO

        Public Shared Function FillCollection(Of T)(ByVal dr As IDataReader) As List(Of T)
            Dim objects As New List(Of T)
            Try
                While dr.Read()
                    objects.Add(CType(CreateObject(GetType(T), dr), T))
                End While
            Finally
                dr.Close()
            End Try
            Return objects
        End Function

        ''' <summary>The first row's object, or Nothing when there is no row.</summary>
        Public Shared Function FillObject(ByVal dr As IDataReader, ByVal objType As Type) As Object
            Try
                If dr.Read() Then Return CreateObject(objType, dr)
                Return Nothing
            Finally
                dr.Close()
            End Try
        End Function

        Private Shared Function CreateObject(ByVal objType As Type, ByVal dr As IDataReader) As Object
            Dim obj As Object = Activator.CreateInstance(objType)
            For i As Integer = 0 To dr.FieldCount - 1
                Dim prop As PropertyInfo = objType.GetProperty(dr.GetName(i), BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If prop IsNot Nothing AndAlso prop.CanWrite AndAlso Not dr.IsDBNull(i) Then
                    prop.SetValue(obj, Convert.ChangeType(dr.GetValue(i), prop.PropertyType), Nothing)
                End If
            Next
            Return obj
        End Function

    End Class

    ''' <summary>
    ''' The host's cache. MemoryCache rather than HttpRuntime.Cache: under Mono, touching HttpRuntime
    ''' outside a web host swaps the configuration system for the web one.
    ''' </summary>
    Public Class DataCache

        Public Shared Function GetCache(ByVal cacheKey As String) As Object
            Return MemoryCache.Default.Get(cacheKey)
        End Function

        Public Shared Sub SetCache(ByVal cacheKey As String, ByVal objObject As Object, ByVal expiration As TimeSpan)
            MemoryCache.Default.Set(cacheKey, objObject, DateTimeOffset.Now.Add(expiration))
        End Sub

        Public Shared Sub RemoveCache(ByVal cacheKey As String)
            MemoryCache.Default.Remove(cacheKey)
        End Sub

    End Class

    Public Class XmlUtils

        ''' <summary>Escapes text for an XML element's content.</summary>
        Public Shared Function XMLEncode(ByVal value As String) As String
            If value Is Nothing Then Return ""
            Return System.Security.SecurityElement.Escape(value)
        End Function

    End Class

End Namespace
