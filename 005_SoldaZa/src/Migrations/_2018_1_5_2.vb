' Declares a migration with empty Up and Down, so it runs no schema change. Applying it still
' records its Id and model snapshot in the migration history. One description about the ServerInfo
' table is exposed through IDBUpdate with RELEASE_VERSION.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations

    <GeneratedCode("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class _2018_1_5_2
        Inherits DbMigration
        Implements IMigrationMetadata, IDBUpdate

        Private ReadOnly Resources As New ResourceManager(GetType(_2018_1_5_2))

        ''' <summary>
        ''' _2018_1_5_1 and _2018_1_P3 use the same version string, so their descriptions all report
        ''' one release.
        ''' </summary>
        Private Const RELEASE_VERSION As String = "2018.1.5.0"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                Return "201801031702364_2018_1_5_2"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source() As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target() As String Implements IMigrationMetadata.Target
            Get
                ' Returns the serialized model snapshot stored under Target. If that entry is
                ' absent, GetString returns Nothing.
                Return Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Return New List(Of DBUpdate) From {
                    New DBUpdate("Fixing migration for column adjustments in ServerInfo table.", RELEASE_VERSION)
                }
            End Get
        End Property

        Public Overrides Sub Up()

        End Sub

        Public Overrides Sub Down()

        End Sub
    End Class

End Namespace
