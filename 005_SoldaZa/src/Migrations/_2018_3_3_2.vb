' Adds a non-nullable Boolean column HelperRelateToParentDocument to the WorkflowSchemas table,
' with a default of True, and removes it again on rollback. Entity Framework reads the migration's
' identity and model snapshot through the IMigrationMetadata members. UpdateDescriptions gives a
' readable summary, tagged with the release version, to whatever consumes IDBUpdate.
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports DocuProCommon.POCO

Namespace Migrations
    <System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class _2018_3_3_2
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        ReadOnly Resources As System.Resources.ResourceManager

        ''' <summary>
        ''' Release tag passed with each description built in UpdateDescriptions.
        ''' </summary>
        Const RELEASE_VERSION As String = "2018.3.3.0"

        Public Sub New()
            Me.Resources = New System.Resources.ResourceManager(GetType(_2018_3_3_2))

        End Sub

        Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
            Get
                ' The leading digits are the timestamp Entity Framework uses to order migrations,
                ' and the suffix repeats the class name.
                Return "201805012149028_2018_3_3_2"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target As String Implements IMigrationMetadata.Target
            Get
                ' Reads the model snapshot stored under the key Target in the resource file for
                ' this class.
                Return Me.Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                ' A new list is built on every read, so changes a caller makes to one result do
                ' not show up in the next.
                Dim lstUpdates As New List(Of DBUpdate)

                'NOTE: if description spans multiple lines, add a '&' before the '_' to make the text concatenation work
                lstUpdates.Add(New DBUpdate("Add HelperRelateToParentDocument to WorkflowSchemas.", RELEASE_VERSION))

                Return lstUpdates
            End Get

        End Property


        Public Overrides Sub Up()
            ' The default of True fills in rows that already exist, which a NOT NULL column needs
            ' when the table already has data.
            AddColumn("dbo.WorkflowSchemas", "HelperRelateToParentDocument", Function(c) c.Boolean(nullable:=False, defaultValue:=True))

        End Sub

        Public Overrides Sub Down()
            DropColumn("dbo.WorkflowSchemas", "HelperRelateToParentDocument")
        End Sub
    End Class
End Namespace
