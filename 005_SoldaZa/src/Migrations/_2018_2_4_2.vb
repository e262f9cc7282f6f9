' Declares a migration with empty Up and Down, so it alters no tables. Entity Framework still
' records its Id and the snapshot from the Target resource. One description about Find It shortcut
' keys is exposed through IDBUpdate, paired with RELEASE_VERSION.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations

    <GeneratedCode("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class _2018_2_4_2
        Inherits DbMigration
        Implements IMigrationMetadata, IDBUpdate

        Private ReadOnly Resources As New ResourceManager(GetType(_2018_2_4_2))

        Private Const RELEASE_VERSION As String = "2018.2.4.0"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                ' These digits sort after _2018_2_4_1's Id, so when both are pending this
                ' migration runs after that one.
                Return "201802192215299_2018_2_4_2"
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
                ' Each read returns a fresh single-item list holding the description and
                ' RELEASE_VERSION.
                Return New List(Of DBUpdate) From {
                    New DBUpdate("Updating security key for a few Find It shortcuts", RELEASE_VERSION)
                }
            End Get
        End Property

        Public Overrides Sub Up()

        End Sub

        Public Overrides Sub Down()

        End Sub
    End Class

End Namespace
