' Declares a migration whose Up and Down make no schema changes. Applying it only records its Id
' in Entity Framework's migration history, together with the Target model snapshot that later
' migrations are compared against. Reverting it removes that history record. UpdateDescriptions
' still returns one 'DB Schema Sync' entry tagged with RELEASE_VERSION.
Imports System.CodeDom.Compiler
Imports System.Data.Entity
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class SyncDatabaseSchema
        Inherits DbMigration
        Implements IMigrationMetadata, IDBUpdate

        Private ReadOnly Resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SyncDatabaseSchema))

        Private Const RELEASE_VERSION As String = "2020.1.0.0"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                Return "201910081707524_2020_1_1_1"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source() As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target() As String Implements IMigrationMetadata.Target
            Get
                Return Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim updates = New List(Of DBUpdate)
                updates.Add(New DBUpdate("DB Schema Sync", RELEASE_VERSION))
                Return updates
            End Get
        End Property

        ''' <summary>
        ''' With no operations, upgrading past this migration touches no table; only the history row
        ''' is written.
        ''' </summary>
        Public Overrides Sub Up()

        End Sub

        ''' <summary>
        ''' Reverting likewise leaves every table exactly as it is.
        ''' </summary>
        Public Overrides Sub Down()

        End Sub
    End Class
End Namespace
