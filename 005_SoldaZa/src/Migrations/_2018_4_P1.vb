' Adds a MaritalStatus lookup table filled from the MaritalStatus enum, and links each
' BirthAndDeath row to it through a new MaritalStatusID column next to a new SurvivingSpouseName
' column. Up builds and seeds the table before adding the columns, index and foreign key, because
' the key needs the referenced rows to exist. Down undoes these steps in reverse order.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class _2018_4_P1
        Inherits DbMigration

        Implements IMigrationMetadata
        Implements IDBUpdate

        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(_2018_4_P1))
        Private Const RELEASE_VERSION As String = "2018.4 P1"

        Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
            Get
                Return "201810081552410_2018_4_P1"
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

                Updates.Add(New DBUpdate("Added spouse and marital status fields to birthdeath table, added value key table for marital status.", RELEASE_VERSION))

                Return Updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' MaritalStatusID is not an identity column, so each row's key is supplied explicitly
            ' from the enum value in the loop below.
            CreateTable(
                "dbo.MaritalStatus",
                Function(c) New With
                    {
                        .MaritalStatusID = c.Int(nullable := False),
                        .Status = c.String(nullable := False, maxLength := 20, unicode := False)
                    }) _
                .PrimaryKey(Function(t) t.MaritalStatusID)

            ' Inserts one row per enum member: the ID is the member's integer value and Status is
            ' its description with each single quote doubled, so it's is written as 'it''s'. Any
            ' description longer than 20 characters will not fit Status.
            For Each MarStat As MaritalStatus In [Enum].GetValues(GetType(MaritalStatus))
                Sql(String.Format("INSERT INTO [dbo].[MaritalStatus] (MaritalStatusID, Status) VAlUES({0}, '{1}')", CInt(MarStat), Core.EnumHelpers.GetEnumDescription(MarStat).Replace("'", "''")))
            Next

            ' Existing rows receive 0, so the foreign key below can be created only if the enum
            ' has a member valued 0 and therefore a MaritalStatus row with ID 0.
            AddColumn("dbo.BirthAndDeath", "MaritalStatusID", Function(c) c.Int(nullable := False, defaultValue := 0))
            AddColumn("dbo.BirthAndDeath", "SurvivingSpouseName", Function(c) c.String(nullable := False, maxLength := 100, unicode := False))
            CreateIndex("dbo.BirthAndDeath", "MaritalStatusID")
            AddForeignKey("dbo.BirthAndDeath", "MaritalStatusID", "dbo.MaritalStatus", "MaritalStatusID")
        End Sub

        Public Overrides Sub Down()
            ' The foreign key is dropped first because the table it references is dropped last.
            DropForeignKey("dbo.BirthAndDeath", "MaritalStatusID", "dbo.MaritalStatus")
            DropIndex("dbo.BirthAndDeath", New String() {"MaritalStatusID"})
            DropColumn("dbo.BirthAndDeath", "SurvivingSpouseName")
            DropColumn("dbo.BirthAndDeath", "MaritalStatusID")
            DropTable("dbo.MaritalStatus")
        End Sub
    End Class
End Namespace
