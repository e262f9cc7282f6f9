' Entity Framework migration that adds a non-null bit column MortgageRegReport, defaulting to 0,
' to the FeeItems table, and removes it on rollback. Besides the EF metadata (id, no source model,
' target model read from embedded resources), it reports one DBUpdate description tagged with the
' release string.
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports DocuProCommon.POCO

Namespace Migrations
    <System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class _2017_1_P2 : Inherits DbMigration : Implements IMigrationMetadata, IDBUpdate

        Private ReadOnly Resources As New System.Resources.ResourceManager(GetType(_2017_1_P2))
        Private Const RELEASE_VERSION = "2017.1 P2"

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Return New List(Of DBUpdate) From {
                    New DBUpdate("Add 'MortgageRegReport' field to FeeItems table", RELEASE_VERSION)
                }
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Id As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Id
            Get
                ' EF orders migrations by this timestamp-prefixed id and records it in the
                ' migrations history.
                Return "201701012217204_2017_1_P2"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Target
            Get
                ' The target model snapshot is read from the resource file paired with this class.
                Return Resources.GetString("Target")
            End Get
        End Property

        Public Overrides Sub Up()
            ' The sys.columns check makes a rerun on a database that already has the column do
            ' nothing, and DEFAULT 0 lets existing rows meet NOT NULL.
            Sql("IF NOT EXISTS (SELECT * FROM sys.columns WHERE Name = 'MortgageRegReport' AND Object_ID = Object_ID('FeeItems')) BEGIN ALTER TABLE [dbo].[FeeItems] ADD [MortgageRegReport] bit NOT NULL DEFAULT 0; END")
        End Sub

        Public Overrides Sub Down()
            ' Reverses Up by removing the column, with no existence check here.
            DropColumn("dbo.FeeItems", "MortgageRegReport")
        End Sub
    End Class
End Namespace
