' Adds a required IsG2GVendor flag to eVendors and drops it on Down. The POCO namespace is not
' imported here, so the update description types are written with their full names.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources

Namespace Migrations

    <GeneratedCode("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class _2018_2_1_1
        Inherits DbMigration
        Implements IMigrationMetadata, IDBUpdate

        Private ReadOnly Resources As New ResourceManager(GetType(_2018_2_1_1))

        Private Const RELEASE_VERSION As String = "2018.2.1.0"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                Return "201801090001045_2018_2_1_1"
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
                ' Builds a new one-item list on every read, pairing the description with
                ' RELEASE_VERSION.
                Return New List(Of DocuProCommon.POCO.DBUpdate) From {
                    New DocuProCommon.POCO.DBUpdate("Adding IsG2GVendor column to eVendor table.", RELEASE_VERSION)
                }
            End Get
        End Property

        Public Overrides Sub Up()
            ' The False default lets the non-nullable bit column be added to a table that already
            ' has rows. Each existing vendor starts with False.
            AddColumn("dbo.eVendors", "IsG2GVendor", Function(c) c.Boolean(nullable:=False, defaultValue:=False))
        End Sub

        Public Overrides Sub Down()
            ' Dropping the column discards every stored flag, so running Up again resets all
            ' vendors to False.
            DropColumn("dbo.eVendors", "IsG2GVendor")
        End Sub
    End Class

End Namespace
