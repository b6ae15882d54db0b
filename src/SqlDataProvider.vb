' Serves as the SQL Server data layer for slide rotator items, reading its settings once in the
' constructor from the default provider of the "data" provider configuration. Each public method
' builds a stored procedure name through GetFullyQualifiedName and hands its arguments to
' SqlHelper, which runs the procedure against ConnectionString. The connection string, owner and
' qualifier are set only in New, so every call after construction uses the same values.
Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports Microsoft.ApplicationBlocks.Data

Imports DotNetNuke
Imports DotNetNuke.Common
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Framework.Providers
Imports DotNetNuke.Services.Exceptions
Imports DotNetNuke.Services.Search

Public Class SqlDataProvider

    Inherits DataProvider

#Region " Private Members "

    Private Const ProviderType As String = "data"
    Private Const ModuleQualifier As String = "GaldeNo_"

    ''' <summary>
    ''' A field initializer runs before the constructor body, so the configuration is already loaded
    ''' when New reads the default provider from it.
    ''' </summary>
    Private _providerConfiguration As ProviderConfiguration = ProviderConfiguration.GetProviderConfiguration(ProviderType)
    Private _connectionString As String
    Private _providerPath As String
    Private _objectQualifier As String
    Private _databaseOwner As String

#End Region

#Region " Constructors "

    Public Sub New()

        ' Read the configuration specific information for this provider
        Dim objProvider As Provider = CType(_providerConfiguration.Providers(_providerConfiguration.DefaultProvider), Provider)

        ' Read the attributes for this provider

        'Get Connection string from web.config
        _connectionString = Config.GetConnectionString()

        ' The site-wide connection string wins, and the provider's own "connectionString"
        ' attribute is used only when that one is empty.
        If _connectionString = "" Then
            ' Use connection string specified in provider
            _connectionString = objProvider.Attributes("connectionString")
        End If

        _providerPath = objProvider.Attributes("providerPath")

        _objectQualifier = objProvider.Attributes("objectQualifier")
        ' A separator is added so that a qualifier of "dnn" becomes "dnn_", while an empty
        ' qualifier stays empty and adds nothing to procedure names.
        If _objectQualifier <> "" And _objectQualifier.EndsWith("_") = False Then
            _objectQualifier += "_"
        End If

        _databaseOwner = objProvider.Attributes("databaseOwner")
        ' Likewise an owner of "dbo" becomes "dbo.", so it can be joined directly in front of the
        ' procedure name.
        If _databaseOwner <> "" And _databaseOwner.EndsWith(".") = False Then
            _databaseOwner += "."
        End If

    End Sub

#End Region

#Region " Properties "

    Public ReadOnly Property ConnectionString() As String
        Get
            Return _connectionString
        End Get
    End Property

    Public ReadOnly Property ProviderPath() As String
        Get
            Return _providerPath
        End Get
    End Property

    Public ReadOnly Property ObjectQualifier() As String
        Get
            Return _objectQualifier
        End Get
    End Property

    Public ReadOnly Property DatabaseOwner() As String
        Get
            Return _databaseOwner
        End Get
    End Property

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' The fixed module prefix is always included, even when both the owner and the qualifier are
    ''' empty.
    ''' </summary>
    Private Function GetFullyQualifiedName(ByVal name As String) As String
        ' Example: owner "dbo." and qualifier "dnn_" give
        ' "dbo.dnn_GaldeNo_GetpsSlideRotators"; with both empty the result is just
        ' "GaldeNo_GetpsSlideRotators".
        Return DatabaseOwner & ObjectQualifier & ModuleQualifier & name
    End Function

    ''' <summary>
    ''' Uses Null.GetNull to turn a null value passed in Field into DBNull.Value before it is sent
    ''' to the database, and returns any other value unchanged.
    ''' </summary>
    Private Function GetNull(ByVal Field As Object) As Object
        Return Null.GetNull(Field, DBNull.Value)
    End Function

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' The returned reader is still open, and the caller must close it to release the connection.
    ''' </summary>
    Public Overrides Function GetpsSlideRotators(ByVal ModuleId As Integer, ByVal ContentType As Integer) As IDataReader
        Return SqlHelper.ExecuteReader(ConnectionString, GetFullyQualifiedName("GetpsSlideRotators"), ModuleId, ContentType)
    End Function

    Public Overrides Function GetpsSlideRotator(ByVal ModuleId As Integer, ByVal ItemId As Integer) As IDataReader
        Return SqlHelper.ExecuteReader(ConnectionString, GetFullyQualifiedName("GetpsSlideRotator"), ModuleId, ItemId)
    End Function

    Public Overrides Sub AddpsSlideRotator(ByVal ModuleId As Integer, ByVal FileURL As String, ByVal Title As String, ByVal AltText As String, ByVal HTML As String, ByVal [Order] As Integer, ByVal LinkURL As String, ByVal LinkType As String, ByVal ContentType As Integer, ByVal UserId As Integer, ByVal ThumbFileURL As String, ByVal ButtonFileURL As String, ByVal ButtonOnFileURL As String, ByVal ButtonHexColour As String, ByVal ButtonOnHexColour As String, ByVal ButtonTextHexColour As String, ByVal ButtonTextOnHexColour As String)
        ' SqlHelper matches these values to the procedure's parameters by position, not by name,
        ' so this order must match the stored procedure's parameter order.
        SqlHelper.ExecuteNonQuery(ConnectionString, GetFullyQualifiedName("AddpsSlideRotator"), ModuleId, FileURL, Title, AltText, HTML, [Order], LinkURL, LinkType, ContentType, UserId, ThumbFileURL, ButtonFileURL, ButtonOnFileURL, ButtonHexColour, ButtonOnHexColour, ButtonTextHexColour, ButtonTextOnHexColour)
    End Sub

    Public Overrides Sub UpdatepsSlideRotator(ByVal ModuleId As Integer, ByVal ItemId As Integer, ByVal FileURL As String, ByVal [Order] As Integer, ByVal Title As String, ByVal AltText As String, ByVal HTML As String, ByVal LinkURL As String, ByVal LinkType As String, ByVal ContentType As Integer, ByVal UserId As Integer, ByVal ThumbFileURL As String, ByVal ButtonFileURL As String, ByVal ButtonOnFileURL As String, ByVal ButtonHexColour As String, ByVal ButtonOnHexColour As String, ByVal ButtonTextHexColour As String, ByVal ButtonTextOnHexColour As String)
        ' Order is passed after HTML here, even though it comes right after FileURL in this
        ' method's signature, because the call follows the procedure's parameter order.
        SqlHelper.ExecuteNonQuery(ConnectionString, GetFullyQualifiedName("UpdatepsSlideRotator"), ModuleId, ItemId, FileURL, Title, AltText, HTML, [Order], LinkURL, LinkType, ContentType, UserId, ThumbFileURL, ButtonFileURL, ButtonOnFileURL, ButtonHexColour, ButtonOnHexColour, ButtonTextHexColour, ButtonTextOnHexColour)
    End Sub

    Public Overrides Sub DeletepsSlideRotator(ByVal ModuleId As Integer, ByVal ItemId As Integer)
        ' ModuleId is passed along with ItemId.
        SqlHelper.ExecuteNonQuery(ConnectionString, GetFullyQualifiedName("DeletepsSlideRotator"), ModuleId, ItemId)
    End Sub

#End Region

End Class
