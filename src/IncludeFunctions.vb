Imports DotNetNuke.UI.Utilities

''' <summary>
''' Script includes shared by the module's controls.
''' </summary>
Public Class IncludeFunctions

    Private Const HostjQuery As String = "/Resources/Shared/Scripts/jquery/jquery.min.js"

    ''' <summary>
    ''' Registers jQuery once per page: the file at fileLocation when one is given, else the
    ''' host's jQuery when include is set, else nothing. The three flags before include are
    ''' not read.
    ''' </summary>
    Public Shared Sub InjectjQueryLibary(ByVal page As Page, ByVal debug As Boolean, ByVal uiRequired As Boolean, ByVal blnRegister As Boolean, ByVal include As Boolean, ByVal fileLocation As String)
        Dim src As String = fileLocation
        If src = "" AndAlso include Then src = DotNetNuke.Common.Globals.ApplicationPath & HostjQuery
        If src <> "" AndAlso Not ClientAPI.IsClientScriptBlockRegistered(page, "jquery.js") Then
            ClientAPI.RegisterClientScriptBlock(page, "jquery.js", "<script src=""" & src & """ type=""text/javascript""></script>")
        End If
    End Sub

End Class
