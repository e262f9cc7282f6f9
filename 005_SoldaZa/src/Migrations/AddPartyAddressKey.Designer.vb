Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources

Namespace Migrations
    
    <GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class AddPartyAddressKey
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate
    
        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(AddPartyAddressKey))
        
        Private Const RELEASE_VERSION As String = "2019.2.0.0"
        
        Private ReadOnly Property Id() As String Implements IMigrationMetadata.Id
            Get
                Return "201903122234188_2019_2_6_3"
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
                descriptions.Add(New DocuProCommon.POCO.DBUpdate("Added new security key for viewing party addresses", RELEASE_VERSION))
                Return descriptions

            End Get
        End Property
        
        Public Overrides Sub Up()
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'doc_allow_show_party_addresses', KeyGroupID, 'Allow Show Party Addresses', '', 0 FROM KeyGroups WHERE GroupName = 'Documents'")
        End Sub

        Public Overrides Sub Down()
            Sql("DELETE FROM RoleKeys WHERE KeyID = 'doc_allow_show_party_addresses'")
            Sql("DELETE FROM Keys WHERE KeyID = 'doc_allow_show_party_addresses'")
        End Sub
    End Class
End Namespace
