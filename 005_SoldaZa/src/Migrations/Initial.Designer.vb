Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.Interfaces

Namespace Migrations
  <GeneratedCode("EntityFramework.Migrations", "6.1.3-40302")>
  Public NotInheritable Class Initial
    Inherits Global.System.Data.Entity.Migrations.DbMigration
    Implements IMigrationMetadata
    Implements IDBUpdate

    Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(Initial))

    Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
      Get
        Return "201611141903349_Initial"
      End Get
    End Property

    Private ReadOnly Property IMigrationMetadata_Source As String Implements IMigrationMetadata.Source
      Get
        Return Nothing
      End Get
    End Property

    Private ReadOnly Property IMigrationMetadata_Target As String Implements IMigrationMetadata.Target
      Get
        Return Resources.GetString("Target")
      End Get
    End Property

    Public ReadOnly Property UpdateDescriptions As List(Of DocuProCommon.POCO.DBUpdate) Implements IDBUpdate.UpdateDescriptions
      Get
        Dim updates As List(Of DocuProCommon.POCO.DBUpdate) = New List(Of DocuProCommon.POCO.DBUpdate)

        Return updates
      End Get
    End Property

    Public Overrides Sub Up()
    End Sub

    Public Overrides Sub Down()
    End Sub
  End Class
End Namespace
