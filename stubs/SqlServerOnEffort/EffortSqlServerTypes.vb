' Stand-in for SQL Server's column type names on the in-memory store (Effort).
Imports System.Collections.ObjectModel
Imports System.Data.Entity.Core.Common
Imports System.Data.Entity.Core.Metadata.Edm
Imports System.Reflection
Imports System.Xml
Imports Effort.Provider

''' <summary>
''' Stands in for SQL Server's column type names on the in-memory store: the maps name SQL Server
''' types (HasColumnType("int"), "varchar", "money", ...), which the Effort manifest does not list.
''' A host's App.config (the tests' one) registers this as the "Effort.Provider" services; each SQL Server name is
''' a store type of the Effort type that holds the same values.
''' </summary>
Public Class SqlServerTypesEffortProviderServices
    Inherits EffortProviderServices

    Public Shared Shadows ReadOnly Instance As New SqlServerTypesEffortProviderServices()

    Protected Overrides Function GetDbProviderManifest(manifestToken As String) As DbProviderManifest
        Return SqlServerTypesManifest.Instance
    End Function

    ''' <summary>
    ''' Effort gives a column its bytes type only when the type is named "binary", so the varbinary
    ''' type bears that name while the store's tables are made.
    ''' </summary>
    Protected Overrides Sub DbCreateDatabase(connection As System.Data.Common.DbConnection, commandTimeout As Integer?, storeItemCollection As StoreItemCollection)
        Dim name = GetType(EdmType).GetField("_name", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim varbinary = SqlServerTypesManifest.Instance.GetStoreTypes().Single(Function(t) t.Name = "varbinary")
        name.SetValue(varbinary, "binary")
        Try
            MyBase.DbCreateDatabase(connection, commandTimeout, storeItemCollection)
        Finally
            name.SetValue(varbinary, "varbinary")
        End Try
    End Sub

End Class

Public Class SqlServerTypesManifest
    Inherits EffortProviderManifest

    ''' <summary>The SQL Server type names the maps use, each with the Effort type it stands for.</summary>
    Private Shared ReadOnly _aliases As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"int", "int32"}, {"bigint", "int64"}, {"bit", "boolean"}, {"money", "decimal"}, {"numeric", "decimal"},
        {"date", "datetime"}, {"varchar", "string"}, {"nvarchar", "string"}, {"char", "string"}, {"nchar", "string"},
        {"text", "string"}, {"xml", "string"}, {"varchar(max)", "string"}, {"varbinary", "binary"}}

    Public Shared ReadOnly Instance As New SqlServerTypesManifest()

    Private ReadOnly _storeTypes As ReadOnlyCollection(Of PrimitiveType)

    Private Sub New()
        MyBase.New(EffortVersion.Version1)
        _storeTypes = MyBase.GetStoreTypes().Concat(New AliasTypes().GetStoreTypes()).ToList().AsReadOnly()
    End Sub

    Public Overrides Function GetStoreTypes() As ReadOnlyCollection(Of PrimitiveType)
        Return _storeTypes
    End Function

    Public Overrides Function GetEdmType(storeType As TypeUsage) As TypeUsage
        Dim canonical As String = Nothing
        If _aliases.TryGetValue(storeType.EdmType.Name, canonical) Then
            Dim type = MyBase.GetStoreTypes().Single(Function(t) t.Name = canonical)
            storeType = TypeUsage.Create(type, storeType.Facets.Where(Function(f) type.FacetDescriptions.Any(Function(d) d.FacetName = f.Name)))
        End If
        Return MyBase.GetEdmType(storeType)
    End Function

    ''' <summary>Reads the alias types from Effort's own manifest, each alias a copy of its Effort type.</summary>
    Private Class AliasTypes
        Inherits DbXmlEnabledProviderManifest

        Public Sub New()
            MyBase.New(_Read())
        End Sub

        Private Shared Function _Read() As XmlReader
            Dim manifest = XDocument.Load(GetType(EffortProviderManifest).Assembly.GetManifestResourceStream("Effort.Provider.EffortProviderManifest.xml"))
            Dim types = manifest.Root.Elements().First(Function(e) e.Name.LocalName = "Types")
            Dim effortTypes = types.Elements().ToList()
            types.RemoveNodes()
            For Each pair In _aliases
                Dim copy = New XElement(effortTypes.First(Function(e) e.Attribute("Name").Value = pair.Value))
                copy.SetAttributeValue("Name", pair.Key)
                types.Add(copy)
            Next
            Return manifest.CreateReader()
        End Function

        Public Overrides Function GetEdmType(storeType As TypeUsage) As TypeUsage
            Return Instance.GetEdmType(storeType)
        End Function

        Public Overrides Function GetStoreType(edmType As TypeUsage) As TypeUsage
            Return Instance.GetStoreType(edmType)
        End Function

        Protected Overrides Function GetDbInformation(informationType As String) As XmlReader
            Throw New NotSupportedException()
        End Function
    End Class

End Class
