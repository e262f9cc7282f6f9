' Renames the eVendors entry spelled Simpifile to Simplifile, with a rollback that makes no
' change. Entity Framework uses the Id and Target metadata to order and record the step, and
' UpdateDescriptions labels it with release 2019.2.0.0.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class _2019_2_0_1
        Inherits DbMigration

        Implements IMigrationMetadata
        Implements IDBUpdate

        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(_2019_2_0_1))
        ''' <summary>
        ''' The same release label is used by _2019_2_0_2.
        ''' </summary>
        Private Const RELEASE_VERSION As String = "2019.2.0.0"

        Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
            Get
                Return "201901142155131_2019_2_0_1"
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
                Dim Updates As New List(Of DBUpdate)

                Updates.Add(New DBUpdate("Addressed typo in preferred eVendors", RELEASE_VERSION))

                Return Updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' Only rows that still carry the old spelling match the WHERE clause, so running the
            ' statement again updates nothing.
            Sql("Update [dbo].[eVendors]SET [eVendors].VendorName = 'Simplifile' Where [eVendors].VendorName = 'Simpifile'")
        End Sub

        ''' <summary>
        ''' Rolling back leaves VendorName as Up set it.
        ''' </summary>
        Public Overrides Sub Down()

        End Sub
    End Class

End Namespace
