' Changes ePackageHistory.UserID to a non-nullable int column and turns it back into a string
' column on Down. The POCO namespace is not imported, so the update description types are written
' with full names.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources

Namespace Migrations

    <GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class _2018_2_6
        Inherits DbMigration
        Implements IMigrationMetadata, IDBUpdate

        Private ReadOnly Resources As New ResourceManager(GetType(_2018_2_6))

        Private Const RELEASE_VERSION As String = "2018.2.6.0"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                Return "201803261608573_2018_2_6"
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

        Public ReadOnly Property UpdateDescriptions As List(Of DocuProCommon.POCO.DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Return New List(Of DocuProCommon.POCO.DBUpdate) From {
                    New DocuProCommon.POCO.DBUpdate("Updating ePackageHistoryId data type in model to match database.", RELEASE_VERSION)
                }
            End Get
        End Property

        Public Overrides Sub Up()
            ' SQL Server converts the existing values during the alter. Any value that is not a
            ' valid integer, or any null, makes the statement fail, and the migration is not
            ' applied.
            AlterColumn("dbo.ePackageHistory", "UserID", Function(c) c.Int(nullable:=False))
        End Sub

        Public Overrides Sub Down()
            ' String() with no arguments yields a nullable Unicode column of unlimited length, so
            ' every int value converts back without loss.
            AlterColumn("dbo.ePackageHistory", "UserID", Function(c) c.String())
        End Sub
    End Class

End Namespace
