' Stand-in for DotNetNuke's provider configuration (the dotnetnuke/* sections of web.config) and
' for its reflection helper that creates the configured provider of a type.
Imports System.Collections.Specialized
Imports System.Configuration
Imports System.Xml

Namespace DotNetNuke.Framework.Providers

    Public Class Provider

        Private ReadOnly _attributes As New NameValueCollection()

        Public Sub New(ByVal attributes As XmlAttributeCollection)
            ' Every attribute is kept here, name and type among them, and no Type property is
            ' offered, whereas DNN's Provider keeps name and type in their own properties and
            ' leaves them out of Attributes.
            For Each attribute As XmlAttribute In attributes
                _attributes.Add(attribute.Name, attribute.Value)
            Next
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _attributes("name")
            End Get
        End Property

        Public ReadOnly Property Attributes() As NameValueCollection
            Get
                Return _attributes
            End Get
        End Property

    End Class

    Public Class ProviderConfiguration

        Private ReadOnly _providers As New Hashtable()
        Private _defaultProvider As String

        ''' <summary>The section dotnetnuke/{provider} of the configuration file.</summary>
        Public Shared Function GetProviderConfiguration(ByVal strProvider As String) As ProviderConfiguration
            Return CType(ConfigurationManager.GetSection("dotnetnuke/" & strProvider), ProviderConfiguration)
        End Function

        Public ReadOnly Property DefaultProvider() As String
            Get
                Return _defaultProvider
            End Get
        End Property

        Public ReadOnly Property Providers() As Hashtable
            Get
                Return _providers
            End Get
        End Property

        Friend Sub LoadValuesFromConfigurationXml(ByVal node As XmlNode)
            _defaultProvider = node.Attributes("defaultProvider").Value
            For Each child As XmlNode In node.SelectSingleNode("providers").ChildNodes
                Select Case child.Name
                    Case "add"
                        Dim provider As New Provider(child.Attributes)
                        _providers(provider.Name) = provider
                    Case "remove"
                        _providers.Remove(child.Attributes("name").Value)
                    Case "clear"
                        _providers.Clear()
                End Select
            Next
        End Sub

    End Class

    Public Class ProviderConfigurationHandler
        Implements IConfigurationSectionHandler

        Public Function Create(ByVal parent As Object, ByVal context As Object, ByVal node As XmlNode) As Object Implements IConfigurationSectionHandler.Create
            Dim configuration As New ProviderConfiguration()
            configuration.LoadValuesFromConfigurationXml(node)
            Return configuration
        End Function

    End Class

End Namespace

Namespace DotNetNuke.Framework

    Public Class Reflection

        ''' <summary>
        ''' Creates the default provider of a provider type: the class named after that provider in
        ''' the given namespace, from the given assembly, or from the assembly named as the namespace.
        ''' </summary>
        Public Shared Function CreateObject(ByVal objectProviderType As String, ByVal objectNamespace As String, ByVal objectAssemblyName As String) As Object
            Dim configuration As Providers.ProviderConfiguration = Providers.ProviderConfiguration.GetProviderConfiguration(objectProviderType)
            If objectAssemblyName = "" Then objectAssemblyName = objectNamespace
            Return Activator.CreateInstance(Type.GetType(objectNamespace & "." & configuration.DefaultProvider & ", " & objectAssemblyName, True))
        End Function

    End Class

End Namespace
