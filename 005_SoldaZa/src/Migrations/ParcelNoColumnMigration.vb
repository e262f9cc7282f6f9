' Lifts the 30-character limit on the ParcelNo column of dbo.PT55 and can put that limit back.
' Both directions keep the column non-Unicode. UpdateDescriptions ties one description to the
' release constant, and the IMigrationMetadata members give Entity Framework the Id and the target
' model.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.4.0")>
    Public NotInheritable Class ParcelNoColumnMigration
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate


        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(ParcelNoColumnMigration))
        
        Const RELEASE_VERSION As String = "2020.2.0.0"

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim obj As New List(Of DBUpdate)
                obj.Add(new DBUpdate("Updated ParcelNo column in PT55 table in order to store all parcel numbers from the document.", RELEASE_VERSION))
                Return obj
            End Get
        End Property
        
        Public Overrides Sub Up()
            ' With maxLength left out, the SQL Server provider emits varchar(max). Setting unicode
            ' to False keeps the column varchar rather than nvarchar.
            AlterColumn("dbo.PT55", "ParcelNo", Function(c) c.String(unicode := False))
            
        End Sub
        
        Public Overrides Sub Down()
            ' Shrinking the column back to varchar(30) fails in SQL Server while any stored
            ' ParcelNo is longer than 30 characters. Overlong values must be shortened before this
            ' step can run.
            AlterColumn("dbo.PT55", "ParcelNo", Function(c) c.String(maxLength := 30, unicode := False))
            
        End Sub
        
        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                Return "202002072340032_2020_2_4_2"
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
    End Class
End Namespace
