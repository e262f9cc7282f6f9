' Records a migration that changes no data or schema. Up and Down are empty, so applying it only
' stores the model snapshot returned by Target and the release note about the Cities foreign key
' in the Legal model.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.4.0")>
    Public NotInheritable Class _2020_3_2_2
        Inherits DbMigration
        Implements IMigrationMetadata, IDBUpdate

        ReadOnly Resources As ResourceManager = New ResourceManager(GetType(_2020_3_2_2))
        Private Const RELEASE_VERSION = "2020.3.0.0"

        Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
            Get
                Return "202004202140003_2020_3_2_2"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target As String Implements IMigrationMetadata.Target
            Get
                ' The model change lives only in this snapshot. Entity Framework compares the
                ' current model against it when scaffolding the next migration.
                Return Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim updates As New List(Of DBUpdate)

                updates.Add(New DBUpdate("Foreign Key model sync for Cities in Legal model", RELEASE_VERSION))

                Return updates
            End Get
        End Property

        ''' <summary>
        ''' No SQL runs, but the migration still counts as applied once Entity Framework records its
        ''' Id in the history table.
        ''' </summary>
        Public Overrides Sub Up()
        End Sub

        Public Overrides Sub Down()
        End Sub
    End Class
End Namespace
