' Adds a required Comments column of up to 100 Unicode characters to RelatedDocs, and drops it on
' rollback along with any text stored in it. Entity Framework picks up the migration through the
' IMigrationMetadata members. UpdateDescriptions reports the change under release 2018.4.1.0.
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports DocuProCommon.POCO

Namespace Migrations
    <System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class _2018_4_1_1
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        ReadOnly Resources As System.Resources.ResourceManager

        Const RELEASE_VERSION As String = "2018.4.1.0"

        Public Sub New()
            Me.Resources = New System.Resources.ResourceManager(GetType(_2018_4_1_1))

        End Sub

        Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
            Get
                Return "201807062132557_2018_4_1_1"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target As String Implements IMigrationMetadata.Target
            Get
                ' Model snapshot that Entity Framework compares against after this migration is
                ' applied.
                Return Me.Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim lstUpdates As New List(Of DBUpdate)

                'NOTE: if description spans multiple lines, add a '&' before the '_' to make the text concatenation work
                lstUpdates.Add(New DBUpdate("Add Comments field to RelatedDocs", RELEASE_VERSION))

                Return lstUpdates
            End Get

        End Property

        Public Overrides Sub Up()
            ' Because the column is not nullable, existing rows need a value; the empty-string
            ' default fills every current row and any insert that leaves out Comments.
            AddColumn("dbo.RelatedDocs", "Comments", Function(c) c.[String](nullable:=False, maxLength:=100, unicode:=True, defaultValue:=""))

        End Sub

        Public Overrides Sub Down()
            ' Dropping the column throws away every comment saved since Up ran.
            DropColumn("dbo.RelatedDocs", "Comments")

        End Sub
    End Class
End Namespace
