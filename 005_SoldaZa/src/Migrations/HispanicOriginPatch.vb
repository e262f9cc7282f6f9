' Adds a Hispanic Origin marriage field and links it to one MarriageStateFields entry as an Entity
' Framework migration. It also sets an eRecording labeling option to True and adds two ethnicity
' flags to MarriageParties. Each of the three raw SQL statements checks for an existing row first,
' so running them again still leaves a single row each. The schema changes use AddColumn, and Down
' reverses them.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCodeAttribute("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class HispanicOriginPatch
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(HispanicOriginPatch))

        Private Const SPRINT_3_PATCH_2 As String = "2017.3 P2"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                ' This Id sorts before BirthDeathReportKeyPatch's Id. Both share 2017070121014,
                ' and then 29 compares lower than 31.
                Return "201707012101429_2017_3_P2"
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
                Dim updates = New List(Of DBUpdate)
                updates.Add(New DBUpdate("Adding additional race value for WY counties", SPRINT_3_PATCH_2))
                updates.Add(New DBUpdate("Setting default to add labels when page added in eRecording", SPRINT_3_PATCH_2))
                updates.Add(New DBUpdate("Adding additional columns to MarriageParties for ethnicity selections", SPRINT_3_PATCH_2))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' IDENTITY_INSERT is turned on only to write the fixed MarriageFieldID 129 and is
            ' turned off straight after, because SQL Server allows it on for just one table per
            ' session.
            Sql("IF Not EXISTS (SELECT MarriageFieldID FROM MarriageFields WHERE MarriageFieldID = " & 129 & ") BEGIN SET IDENTITY_INSERT MarriageFields ON; INSERT INTO MarriageFields (MarriageFieldID, Description) Values (" & 129 & ", 'Hispanic Origin');SET IDENTITY_INSERT MarriageFields OFF; END")
            ' The VALUES list has no column names, so it depends on the column order of
            ' MarriageStateFields. Adding or reordering columns in that table breaks this
            ' statement.
            Sql("IF Not EXISTS (SELECT MarriageFieldID FROM MarriageStateFields WHERE MarriageStateID = " & 5 & " AND MarriageFieldID = " & 129 & ") BEGIN INSERT INTO MarriageStateFields VALUES (" & 5 & ", " & 129 & ", " & 5 & ", 'Hispanic Origin', 1, 0, 1, 0, 5); END")
            ' This acts as an upsert. If the key already exists, every Options row with that key
            ' is set to True, whatever its DeptID and UserID. Otherwise one row with DeptID 0 and
            ' UserID 0 is added.
            Sql("IF Not EXISTS (SELECT OptionKey FROM Options WHERE OptionKey = 'erec_add_labels_to_added_pages_in_recorder')BEGIN INSERT INTO Options (DeptID, UserID, OptionKey, OptionValue)VALUES (0,0,'erec_add_labels_to_added_pages_in_recorder','True') END ELSE BEGIN UPDATE [dbo].[Options] SET [OptionValue] = 'True' WHERE OptionKey = 'erec_add_labels_to_added_pages_in_recorder'END")
            ' The columns are non-null, so every existing party row gets False in NotHispanic and
            ' True in ChoseNotToAnswerEthnicity.
            AddColumn("dbo.MarriageParties", "NotHispanic", Function(c) c.Boolean(nullable:=False, defaultValue:=False))
            AddColumn("dbo.MarriageParties", "ChoseNotToAnswerEthnicity", Function(c) c.Boolean(nullable:=False, defaultValue:=True))
        End Sub

        Public Overrides Sub Down()
            DropColumn("dbo.MarriageParties", "ChoseNotToAnswerEthnicity")
            DropColumn("dbo.MarriageParties", "NotHispanic")
        End Sub
    End Class
End Namespace
