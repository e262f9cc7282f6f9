' Shrinks the Twp and Rge columns of dbo.Subdivisions from 7 to 5 characters as one Entity
' Framework migration, and widens them back to 7 on rollback. Entity Framework reads the Id and
' Target metadata to order and record the step, while UpdateDescriptions labels it with release
' 2018.4.3.0.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class _2018_4_3_1
        Inherits DbMigration

        Implements IMigrationMetadata
        Implements IDBUpdate

        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(_2018_4_3_1))
        Private Const RELEASE_VERSION As String = "2018.4.3.0"

        ''' <summary>
        ''' Entity Framework orders migrations by this Id and records it in its history table once
        ''' Up has run, so changing it makes an applied migration look pending.
        ''' </summary>
        Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
            Get
                Return "201807261546351_2018_4_3_1"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target As String Implements IMigrationMetadata.Target
            Get
                ' The target model snapshot is read from the resource named Target that the
                ' ResourceManager finds for this class.
                Return Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                ' A new list is built on every read, so a caller that changes it does not affect
                ' later reads.
                Dim Updates As New List(Of DBUpdate)
                Updates.Add(New DBUpdate("Updating Twp & Rge column lengths in Subdivisions (2)", RELEASE_VERSION))
                Return Updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' On SQL Server this ALTER fails if any existing Twp or Rge value is longer than 5
            ' characters.
            AlterColumn("dbo.Subdivisions", "Twp", Function(c) c.String(maxLength:=5))
            AlterColumn("dbo.Subdivisions", "Rge", Function(c) c.String(maxLength:=5))
        End Sub

        Public Overrides Sub Down()
            AlterColumn("dbo.Subdivisions", "Rge", Function(c) c.String(maxLength:=7))
            AlterColumn("dbo.Subdivisions", "Twp", Function(c) c.String(maxLength:=7))
        End Sub
    End Class

End Namespace
