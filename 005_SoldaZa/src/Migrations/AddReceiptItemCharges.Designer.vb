Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources

Namespace Migrations
    
    <GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class AddReceiptItemCharges
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate
    
        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(AddReceiptItemCharges))
        
        Private Const RELEASE_VERSION As String = "2019.2.0.0"

        Private ReadOnly Property Id() As String Implements IMigrationMetadata.Id
            Get
                Return "201902181911375_2019_2_4_2"
            End Get
        End Property
        
        Private ReadOnly Property Source() As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property
        
        Private ReadOnly Property Target() As String Implements IMigrationMetadata.Target
            Get
                Return Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DocuProCommon.POCO.DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim descriptions As New List(Of DocuProCommon.POCO.DBUpdate)
                descriptions.Add(New DocuProCommon.POCO.DBUpdate("Added fields to better identify nonstandard receipt items.", RELEASE_VERSION))
                Return descriptions

            End Get
        End Property
        
        Public Overrides Sub Up()
            AddColumn("dbo.ReceiptItems", "OverrideCharges", Function(c) c.Boolean(nullable := False, defaultValue := False))
            AddColumn("dbo.ReceiptItems", "NoCharges", Function(c) c.Boolean(nullable := False, defaultValue := False))
        End Sub
        
        Public Overrides Sub Down()
            DropColumn("dbo.ReceiptItems", "NoCharges")
            DropColumn("dbo.ReceiptItems", "OverrideCharges")
        End Sub
    End Class
End Namespace
