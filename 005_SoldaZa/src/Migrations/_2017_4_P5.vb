' Registers an Entity Framework migration that changes no schema. Up and Down are empty, so
' applying it only records its Id and the model snapshot read from resources. Besides the
' migration metadata, it exposes one update description through IDBUpdate, tagged with
' PATCH_VERSION.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations

    <GeneratedCode("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class _2017_4_P5
        Inherits DbMigration
        Implements IMigrationMetadata, IDBUpdate

        ''' <summary>
        ''' Looks up the resource file named after this class. The Target getter reads its Target
        ''' entry on each access.
        ''' </summary>
        Private ReadOnly Resources As New ResourceManager(GetType(_2017_4_P5))

        Private Const PATCH_VERSION As String = "2017.4 P3"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                Return "201711102202450_2017_4_P5"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source() As String Implements IMigrationMetadata.Source
            Get
                ' Returning Nothing as Source lets Entity Framework take the previous migration's
                ' target as the starting model.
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
                Return New List(Of DBUpdate) From {
                    New DBUpdate("Updating new Wyoming Titles report definitions", PATCH_VERSION)
                }
            End Get
        End Property

        Public Overrides Sub Up()
        End Sub

        Public Overrides Sub Down()
        End Sub
    End Class

End Namespace
