' Declares a migration whose Up and Down contain no operations, so applying or reverting it leaves
' the schema unchanged while Entity Framework records its Id and model snapshot. Through IDBUpdate
' it supplies one description about the Add Receipt shortcut key, tagged with RELEASE_VERSION.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations

    <GeneratedCode("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class _2018_2_4_1
        Inherits DbMigration
        Implements IMigrationMetadata, IDBUpdate

        Private ReadOnly Resources As New ResourceManager(GetType(_2018_2_4_1))

        ''' <summary>
        ''' _2018_2_4_2 uses the same version string, so both migrations' descriptions report one
        ''' release.
        ''' </summary>
        Private Const RELEASE_VERSION As String = "2018.2.4.0"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                Return "201802082214544_2018_2_4_1"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source() As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target() As String Implements IMigrationMetadata.Target
            Get
                ' Entity Framework compares the latest migration's snapshot with the current model
                ' to find changes that have no migration yet.
                Return Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Return New List(Of DBUpdate) From {
                    New DBUpdate("Fixing Add Receipt shortcut security key", RELEASE_VERSION)
                }
            End Get
        End Property

        Public Overrides Sub Up()

        End Sub

        Public Overrides Sub Down()

        End Sub
    End Class

End Namespace
