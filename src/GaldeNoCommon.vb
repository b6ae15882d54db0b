' Holds two small helpers: one reads the running DotNetNuke assembly version and one measures an
' image file on disk.
#Region " Namespaces "

Imports System.Diagnostics.CodeAnalysis

#End Region

Public Class GaldeNoCommon

#Region " Methods "

    ''' <exclude />
    Public Function GetDNNVersion() As Version
        Return System.Reflection.Assembly.GetAssembly(GetType(DotNetNuke.Common.Globals)).GetName().Version
    End Function

    ''' <summary>
    ''' Reports the size through the ByRef arguments; both are reset to 0 first and stay 0 when
    ''' loading fails, because every exception is swallowed.
    ''' </summary>
    Friend Shared Sub GetImageSize(ByVal imagepath As String, ByRef width As Integer, ByRef height As Integer)

        height = 0
        width = 0

        Try
            Dim objImage As System.Drawing.Image = System.Drawing.Image.FromFile(imagepath)
            height = objImage.Height
            width = objImage.Width
            objImage.Dispose()
            ' Some hosts do not permit drawing of images
        Catch exc As Exception
        End Try

    End Sub

#End Region

End Class
