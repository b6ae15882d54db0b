' Stand-in for DotNetNuke's services: module error display, localization from .resx files and
' the file records of the stand-in DNN tables.
Imports System.Threading
Imports System.Web
Imports System.Web.Hosting
Imports System.Web.UI
Imports System.Xml.Linq
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Entities.Modules

Namespace DotNetNuke.Services.Exceptions

    Public Module Exceptions

        ''' <summary>Shows the error inside the module; the end of a redirect is no error.</summary>
        Public Sub ProcessModuleLoadException(ByVal ctrl As Control, ByVal exc As Exception)
            If TypeOf exc Is ThreadAbortException Then Return
            ctrl.Controls.Add(New LiteralControl("<div class=""dnnFormMessage dnnFormError"">Error: " & HttpUtility.HtmlEncode(exc.Message) & "</div>"))
        End Sub

    End Module

End Namespace

Namespace DotNetNuke.Services.Localization

    Public Class Localization

        Public Const LocalResourceDirectory As String = "App_LocalResources"

        Public Shared ReadOnly Property SharedResourceFile() As String
            Get
                Return "~/App_GlobalResources/SharedResources.resx"
            End Get
        End Property

        Public Shared Function GetString(ByVal key As String) As String
            Return GetString(key, SharedResourceFile)
        End Function

        ''' <summary>
        ''' The value of key in the .resx file (".resx" may be left off); a key without a dot
        ''' names its ".Text" entry. Nothing when the file or key is missing.
        ''' </summary>
        Public Shared Function GetString(ByVal key As String, ByVal resourceFile As String) As String
            If Not key.Contains(".") Then key &= ".Text"
            If Not resourceFile.EndsWith(".resx", StringComparison.OrdinalIgnoreCase) Then resourceFile &= ".resx"
            Dim path As String = HostingEnvironment.MapPath(resourceFile)
            Dim resources As Dictionary(Of String, String) = CType(DataCache.GetCache("Resources:" & path), Dictionary(Of String, String))
            If resources Is Nothing Then
                resources = New Dictionary(Of String, String)
                If IO.File.Exists(path) Then
                    For Each data As XElement In XDocument.Load(path).Root.Elements("data")
                        resources(data.Attribute("name").Value) = data.Element("value").Value
                    Next
                End If
                DataCache.SetCache("Resources:" & path, resources, TimeSpan.FromMinutes(20))
            End If
            Dim value As String = Nothing
            resources.TryGetValue(key, value)
            Return value
        End Function

    End Class

End Namespace

Namespace DotNetNuke.Services.FileSystem

    Public Class FileInfo
        Public Property FileName As String
        ''' <summary>The folder's path under the portal's home directory, "" or ending in "/".</summary>
        Public Property Folder As String
    End Class

    Public Class FileController

        Public Function GetFileById(ByVal fileId As Integer, ByVal portalId As Integer) As FileInfo
            Return CType(CBO.FillObject(ModuleController.ExecuteReader("GetFileById", fileId, portalId), GetType(FileInfo)), FileInfo)
        End Function

    End Class

End Namespace
