' Widens the Twp and Rge columns of Subdivisions to 7 characters each. On rollback it narrows them
' back to 5 and 4 characters respectively. Entity Framework tracks the migration through the
' IMigrationMetadata members. UpdateDescriptions reports the change under the same release tag as
' _2018_4_2_1.
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports DocuProCommon.POCO

Namespace Migrations
    <System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class _2018_4_2_2
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        ReadOnly Resources As System.Resources.ResourceManager

        Const RELEASE_VERSION As String = "2018.4.2.0"

        Public Sub New()
            Me.Resources = New System.Resources.ResourceManager(GetType(_2018_4_2_2))

        End Sub

        Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
            Get
                ' Timestamp prefix places this migration after _2018_4_2_1 in Entity Framework's
                ' ordering.
                Return "201807231554100_2018_4_2_2"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target As String Implements IMigrationMetadata.Target
            Get
                Return Me.Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim lstUpdates As New List(Of DBUpdate)

                'NOTE: if description spans multiple lines, add a '&' before the '_' to make the text concatenation work
                lstUpdates.Add(New DBUpdate("Updating Twp & Rge column lengths (1)", RELEASE_VERSION))

                Return lstUpdates
            End Get

        End Property

        Public Overrides Sub Up()
            ' Widening keeps every existing value, so no trimming step is needed first, unlike the
            ' BookTypes change in _2018_3_4_1.
            AlterColumn("dbo.Subdivisions", "Twp", Function(c) c.[String](maxLength:=7))
            AlterColumn("dbo.Subdivisions", "Rge", Function(c) c.[String](maxLength:=7))

        End Sub

        Public Overrides Sub Down()
            ' Brings back the earlier limits of 4 for Rge and 5 for Twp, which were not the same
            ' width before Up. Values stored after Up must fit these limits for the narrowing to
            ' succeed.
            AlterColumn("dbo.Subdivisions", "Rge", Function(c) c.[String](maxLength:=4))
            AlterColumn("dbo.Subdivisions", "Twp", Function(c) c.[String](maxLength:=5))

        End Sub
    End Class
End Namespace
