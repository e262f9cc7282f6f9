' Registers a migration whose Up and Down issue no database operations. It still carries an Id and
' a Target model, so Entity Framework records it as applied and advances the model state. Its
' UpdateDescriptions entry, tagged with RELEASE_VERSION, is its only other output.
Imports System.Data.Entity.Migrations

Namespace Migrations
<System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.4.0")>
Public NotInheritable Class EncryptOptionValues
    Inherits DbMigration
    Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata
    Implements IDBUpdate

    Private ReadOnly Resources As New System.Resources.ResourceManager(GetType(EncryptOptionValues))
    Private Const RELEASE_VERSION As String = "2021.2.0.0"

    Private ReadOnly Property IMigrationMetadataId As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Id
        Get
            ' Entity Framework orders migrations by this Id, so this one runs after lower Ids and
            ' before higher ones.
            Return "202101182244268_2021_2_1_1"
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadataSource As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Source
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadataTarget As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Target
        Get
            Return Resources.GetString("Target")
        End Get
    End Property


    ''' <summary>
    ''' A new list holding a single entry is built on each read.
    ''' </summary>
    Public ReadOnly Property UpdateDescriptions() As List(Of DocuProCommon.POCO.DBUpdate) Implements IDBUpdate.UpdateDescriptions
        Get
            Dim updates As New List(Of DocuProCommon.POCO.DBUpdate)

            updates.Add(New DocuProCommon.POCO.DBUpdate("Encrypted certain option table values.", RELEASE_VERSION))

            Return updates
        End Get
    End Property

    ''' <summary>
    ''' No operations are issued here. Applying the migration only adds its history record.
    ''' </summary>
    Public Overrides Sub Up()
    End Sub

    Public Overrides Sub Down()
    End Sub
End Class
End Namespace
