' Stand-in for DotNetNuke's client script registration and the user controls of its edit screens:
' label, rich text editor, URL picker and audit line.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace DotNetNuke.UI.Utilities

    Public Class ClientAPI

        Public Shared Function IsClientScriptBlockRegistered(ByVal objPage As Page, ByVal key As String) As Boolean
            Return objPage.ClientScript.IsClientScriptBlockRegistered(GetType(ClientAPI), key)
        End Function

        Public Shared Sub RegisterClientScriptBlock(ByVal objPage As Page, ByVal key As String, ByVal strScript As String)
            objPage.ClientScript.RegisterClientScriptBlock(GetType(ClientAPI), key, strScript)
        End Sub

    End Class

End Namespace

Namespace DotNetNuke.UI.UserControls

    ''' <summary>A field label; without Text the host page gives it "{ID}.Text" from the module's resource file.</summary>
    Public Class LabelControl
        Inherits UserControl
        Implements ITextControl

        Public Property Text As String Implements ITextControl.Text
        Public Property ControlName As String
        Public Property Suffix As String

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            Dim target As Control = If(ControlName = "", Nothing, NamingContainer.FindControl(ControlName))
            writer.Write("<label" & If(target Is Nothing, "", " for=""" & target.ClientID & """") & ">" & HttpUtility.HtmlEncode(Text & Suffix) & "</label>")
        End Sub

    End Class

    ''' <summary>The HTML editor: a multi-line text box holding the HTML.</summary>
    Public Class TextEditor
        Inherits UserControl

        Public ReadOnly Property RichText As New TextBox With {.ID = "RichText", .TextMode = TextBoxMode.MultiLine, .Rows = 10, .Columns = 60}

        Public Property Text() As String
            Get
                Return RichText.Text
            End Get
            Set(ByVal value As String)
                RichText.Text = value
            End Set
        End Property

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            Controls.Add(RichText)
            MyBase.OnInit(e)
        End Sub

    End Class

    ''' <summary>
    ''' The link picker: a text box taking "FileID=n" (a portal file), a page id or a URL;
    ''' UrlType is "F", "T" or "U" for these, "N" when empty.
    ''' </summary>
    Public Class UrlControl
        Inherits UserControl

        Private ReadOnly _box As New TextBox With {.ID = "Url", .Columns = 60}

        Public Property Url() As String
            Get
                Return _box.Text.Trim()
            End Get
            Set(ByVal value As String)
                _box.Text = value
            End Set
        End Property

        Public ReadOnly Property UrlType() As String
            Get
                Dim pageId As Integer
                If Url = "" Then Return "N"
                If Url.StartsWith("FileID=", StringComparison.OrdinalIgnoreCase) Then Return "F"
                If Integer.TryParse(Url, pageId) Then Return "T"
                Return "U"
            End Get
        End Property

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            Controls.Add(_box)
            MyBase.OnInit(e)
        End Sub

    End Class

    ''' <summary>Shows who created the record and when.</summary>
    Public Class ModuleAuditControl
        Inherits UserControl

        Public Property CreatedByUser As String
        Public Property CreatedDate As String

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<div class=""dnnAudit"">Created By: " & HttpUtility.HtmlEncode(CreatedByUser) & " on " & HttpUtility.HtmlEncode(CreatedDate) & "</div>")
        End Sub

    End Class

End Namespace
