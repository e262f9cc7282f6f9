' Declares a migration whose Up and Down hold no operations, so applying or reverting it leaves
' the schema as it was. Entity Framework still records the Id and the Target snapshot from the
' class's resources. Through IDBUpdate it supplies one description, paired with RELEASE_VERSION.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations

<GeneratedCode("EntityFramework.Migrations", "6.1.3-40302")>
Public NotInheritable Class _2018_1_5_1
    Inherits DbMigration
    Implements IMigrationMetadata, IDBUpdate

    Private ReadOnly Resources As New ResourceManager(GetType(_2018_1_5_1))

    Private Const RELEASE_VERSION As String = "2018.1.5.0"

    Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
        Get
            ' Entity Framework sorts migrations by this Id, so its leading digits set where this
            ' migration falls among the others.
            Return "201711271831310_2018_1_5_1"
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
            ' A new list is built on each read, so a caller that changes it cannot affect what
            ' later reads return.
            Return New List(Of DBUpdate) From {
                New DBUpdate("Fixing migration for new emailsignature column", RELEASE_VERSION)
            }
        End Get
    End Property

    Public Overrides Sub Up()

    End Sub

    Public Overrides Sub Down()

    End Sub
End Class
End Namespace
