' Inserts a 'Government Lot' option into FieldOptions at sort position 23 and moves three existing
' options down one place; Down undoes both. The release note is exposed through IDBUpdate, and
' Entity Framework uses the metadata members to order the migration and store its model snapshot.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.4.0")>
    Public NotInheritable Class _2020_3_2_1
        Inherits DbMigration
        Implements IMigrationMetadata, IDBUpdate

        ReadOnly Resources As ResourceManager = New ResourceManager(GetType(_2020_3_2_1))
        Private Const RELEASE_VERSION = "2020.3.0.0"

        Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
            Get
                ' The date prefix places this migration after _2020_2_6_2 and before _2020_3_2_2.
                Return "202004131942332_2020_3_2_1"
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

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim updates As New List(Of DBUpdate)

                updates.Add(New DBUpdate("Added option value to skip government lots button", RELEASE_VERSION))

                Return updates
            End Get
        End Property

        ''' <summary>
        ''' Source, Return Method and Received From move from 23, 24, 25 to 24, 25, 26, which frees
        ''' 23 for the new row. The INSERT names no columns, so its five values map onto
        ''' FieldOptions by table column order. All four statements are sent in one batch.
        ''' </summary>
        Public Overrides Sub Up()
            ' Shift down sort orders
            Sql("UPDATE [dbo].[FieldOptions] SET [SortOrder] = 24 WHERE [FieldName] = 'Source';" &
                "UPDATE [dbo].[FieldOptions] SET [SortOrder] = 25 WHERE [FieldName] = 'Return Method';" &
                "UPDATE [dbo].[FieldOptions] SET [SortOrder] = 26 WHERE [FieldName] = 'Received From';" &
                "INSERT INTO [dbo].[FieldOptions] VALUES (26, 1, 'Government Lot', 1, 23)")
        End Sub

        Public Overrides Sub Down()
            ' The delete matches by name, so it removes every 'Government Lot' row. The three
            ' options then go back to 23, 24 and 25, their order before Up.
            Sql("DELETE FROM [dbo].[FieldOptions] WHERE [FieldName] = 'Government Lot';")

            Sql("UPDATE [dbo].[FieldOptions] SET [SortOrder] = 23 WHERE [FieldName] = 'Source';" &
                "UPDATE [dbo].[FieldOptions] SET [SortOrder] = 24 WHERE [FieldName] = 'Return Method';" &
                "UPDATE [dbo].[FieldOptions] SET [SortOrder] = 25 WHERE [FieldName] = 'Received From';")
        End Sub

    End Class
End Namespace
