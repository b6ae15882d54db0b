' Plain data holder for one slide, filled by CBO from provider readers and built by the controller
' during import. Nearly every property just wraps a private field with no checks.
' LinkURLFlexSlider instead builds its value from LinkType, LinkURL and ModuleId each time it is
' read.
Imports System
Imports DotNetNuke

''' <summary>
''' CBO matches reader columns to these property names, so renaming a property changes which column
''' fills it. Export and import also list the fields by hand.
''' </summary>
Public Class PSimageRotatorInfo


#Region " Private Members "

    Private _ModuleId As Integer
    Private _ItemId As Integer
    Private _FileURL As String
    Private _Title As String
    Private _AltText As String
    Private _HTML As String
    Private _Order As Integer
    ''' <summary>
    ''' The controller's add and update calls never pass FilePath or the three file-path properties
    ''' below to the provider.
    ''' </summary>
    Private _FilePath As String
    Private _LinkURL As String
    Private _LinkType As String
    Private _LinkURLResult As String
    Private _LinkURLFlexSlider As String
    Private _ContentType As Integer

    ''' <summary>
    ''' Sent to the provider as the UserId argument on both add and update.
    ''' </summary>
    Private _CreatedByUser As Integer
    Private _CreatedDate As Date
    Private _CreatedByUserName As String

    Private _ThumbFileURL As String
    ''' <summary>
    ''' Property names differ from these fields: ButtonFileURL wraps _ButtonBGFileURL, and
    ''' ButtonOnFileURL wraps _ButtonHoverBGFileURL.
    ''' </summary>
    Private _ButtonBGFileURL As String
    Private _ButtonHoverBGFileURL As String

    ''' <summary>
    ''' The hex colour properties wrap these four fields; "On" in a property name matches "Hover" in
    ''' the field name.
    ''' </summary>
    Private _ButtonBGColour As String
    Private _ButtonHoverBGColour As String
    Private _ButtonTextColour As String
    Private _ButtonTextHoverColour As String
#End Region


#Region " Public Properties "

    ''' <summary>
    ''' Scopes every provider call; import sets it to the target module.
    ''' </summary>
    Public Property ModuleId() As Integer
        Get
            Return _ModuleId
        End Get
        Set(ByVal Value As Integer)
            _ModuleId = Value
        End Set
    End Property

    ''' <summary>
    ''' Identifies the slide within its module for single reads, updates and deletes; add ignores
    ''' it.
    ''' </summary>
    Public Property ItemId() As Integer
        Get
            Return _ItemId
        End Get
        Set(ByVal Value As Integer)
            _ItemId = Value
        End Set
    End Property

    Public Property FilePath() As String
        Get
            Return _FilePath
        End Get
        Set(ByVal Value As String)
            _FilePath = Value
        End Set
    End Property

    Public Property FileURL() As String
        Get
            Return _FileURL
        End Get
        Set(ByVal Value As String)
            _FileURL = Value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal Value As String)
            _Title = Value
        End Set
    End Property

    Public Property AltText() As String
        Get
            Return _AltText
        End Get
        Set(ByVal Value As String)
            _AltText = Value
        End Set
    End Property

    Public Property HTML() As String
        Get
            Return _HTML
        End Get
        Set(ByVal Value As String)
            _HTML = Value
        End Set
    End Property

    ''' <summary>
    ''' Exported as decimal text and parsed back with CInt on import.
    ''' </summary>
    Public Property Order() As Integer
        Get
            Return _Order
        End Get
        Set(ByVal Value As Integer)
            _Order = Value
        End Set
    End Property

    Public Property LinkURL() As String
        Get
            Return _LinkURL
        End Get
        Set(ByVal Value As String)
            _LinkURL = Value
        End Set
    End Property

    ''' <summary>
    ''' LinkURLFlexSlider reads this as a one-letter code, compared case-insensitively.
    ''' </summary>
    Public Property LinkType() As String
        Get
            Return _LinkType
        End Get
        Set(ByVal Value As String)
            _LinkType = Value
        End Set
    End Property

    ''' <summary>
    ''' Used as the provider's row filter; export requests 0.
    ''' </summary>
    Public Property ContentType() As Integer
        Get
            Return _ContentType
        End Get
        Set(ByVal Value As Integer)
            _ContentType = Value
        End Set
    End Property

    Public Property LinkURLResult() As String
        Get
            Return _LinkURLResult
        End Get
        Set(ByVal Value As String)
            _LinkURLResult = Value
        End Set
    End Property

    Public Property CreatedByUser() As Integer
        Get
            Return _CreatedByUser
        End Get
        Set(ByVal Value As Integer)
            _CreatedByUser = Value
        End Set
    End Property

    ''' <summary>
    ''' Not passed on add or update.
    ''' </summary>
    Public Property CreatedDate() As Date
        Get
            Return _CreatedDate
        End Get
        Set(ByVal Value As Date)
            _CreatedDate = Value
        End Set
    End Property

    Public Property CreatedByUserName() As String
        Get
            Return _CreatedByUserName
        End Get
        Set(ByVal Value As String)
            _CreatedByUserName = Value
        End Set
    End Property

#End Region

#Region " Thumbnail and Button Properties "
    Public Property ThumbFileURL() As String
        Get
            Return _ThumbFileURL
        End Get
        Set(ByVal Value As String)
            _ThumbFileURL = Value
        End Set
    End Property

    Public Property ButtonFileURL() As String
        Get
            Return _ButtonBGFileURL
        End Get
        Set(ByVal Value As String)
            _ButtonBGFileURL = Value
        End Set
    End Property

    Public Property ButtonOnFileURL() As String
        Get
            Return _ButtonHoverBGFileURL
        End Get
        Set(ByVal Value As String)
            _ButtonHoverBGFileURL = Value
        End Set
    End Property

    Public Property ButtonHexColour() As String
        Get
            Return _ButtonBGColour
        End Get
        Set(ByVal Value As String)
            _ButtonBGColour = Value
        End Set
    End Property

    Public Property ButtonOnHexColour() As String
        Get
            Return _ButtonHoverBGColour
        End Get
        Set(ByVal Value As String)
            _ButtonHoverBGColour = Value
        End Set
    End Property

    Public Property ButtonTextHexColour() As String
        Get
            Return _ButtonTextColour
        End Get
        Set(ByVal Value As String)
            _ButtonTextColour = Value
        End Set
    End Property

    Public Property ButtonTextOnHexColour() As String
        Get
            Return _ButtonTextHoverColour
        End Get
        Set(ByVal Value As String)
            _ButtonTextHoverColour = Value
        End Set
    End Property


    ''' <summary>
    ''' Backed by fields declared after this region.
    ''' </summary>
    Public Property ThumbFilePath() As String
        Get
            Return _ThumbFilePath
        End Get
        Set(ByVal Value As String)
            _ThumbFilePath = Value
        End Set
    End Property

    Public Property ButtonBGFilePath() As String
        Get
            Return _ButtonBGFilePath
        End Get
        Set(ByVal Value As String)
            _ButtonBGFilePath = Value
        End Set
    End Property

    Public Property ButtonHoverBGFilePath() As String
        Get
            Return _ButtonHoverBGFilePath
        End Get
        Set(ByVal Value As String)
            _ButtonHoverBGFilePath = Value
        End Set
    End Property

#End Region

    Private _ThumbFilePath As String
    Private _ButtonBGFilePath As String
    Private _ButtonHoverBGFilePath As String

    ''' <summary>
    ''' Builds the link on every read from LinkType. "t" treats LinkURL as a tab id for NavigateURL,
    ''' "f" turns it into a LinkClick URL for this module, and "u" returns it unchanged. Any other
    ''' code, or an empty LinkURL, yields "".
    ''' </summary>
    Public Property LinkURLFlexSlider() As String
        Get
            Dim strValue As String = ""
            If Me.LinkURL <> "" Then
                ' LinkType must not be Nothing whenever LinkURL is non-empty, since ToLower is
                ' called on it; "U" and "u" behave alike.
                If Me.LinkType.ToLower = "t" Then
                    ' CType throws if LinkURL isn't whole-number text: "56" works, but "home"
                    ' doesn't.
                    strValue = Common.Globals.NavigateURL(CType(Me.LinkURL, Integer))
                Else
                    If Me.LinkType.ToLower = "f" Then
                        ' Passes 0 as LinkClick's tab argument, alongside this slide's ModuleId.
                        strValue = Common.Globals.LinkClick(Me.LinkURL, 0, Me.ModuleId)
                    Else
                        If Me.LinkType.ToLower = "u" Then
                            ' Example: LinkType "U" with LinkURL "news.aspx" returns "news.aspx"
                            ' as is.
                            strValue = Me.LinkURL
                        Else
                            strValue = ""
                        End If
                    End If
                End If
            End If

            Return strValue
        End Get
        Set(ByVal Value As String)
            _LinkURLFlexSlider = Value
        End Set
    End Property

End Class
