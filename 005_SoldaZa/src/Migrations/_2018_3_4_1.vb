' Shrinks CurrentBookName to 30 characters and CurrentVolCertName to 10 characters in BookTypes.
' It first cuts any longer stored values so the column change does not fail on existing data.
' Rollback widens both columns back to 50 characters but cannot bring back the text that was cut.
' The metadata members feed Entity Framework's migration history, and the description list feeds
' IDBUpdate consumers.
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports DocuProCommon.POCO

Namespace Migrations
    <System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class _2018_3_4_1
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        ReadOnly Resources As System.Resources.ResourceManager

        Const RELEASE_VERSION As String = "2018.3.4.0"

        Public Sub New()
            Me.Resources = New System.Resources.ResourceManager(GetType(_2018_3_4_1))

        End Sub

        Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
            Get
                ' Timestamp prefix sets this migration's place in Entity Framework's ordering; the
                ' suffix is the class name.
                Return "201805101528261_2018_3_4_1"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target As String Implements IMigrationMetadata.Target
            Get
                Return Me.Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim lstUpdates As New List(Of DBUpdate)

                'NOTE: if description spans multiple lines, add a '&' before the '_' to make the text concatenation work
                lstUpdates.Add(New DBUpdate("Update CurrentBookName and CurrentVolCertName field " _
                                            & "lengths in BookTypes to match DocInstruments.", _
                                            RELEASE_VERSION))

                Return lstUpdates
            End Get

        End Property
        Public Overrides Sub Up()
            ' Must run before AlterColumn because SQL Server rejects narrowing a column while rows
            ' hold longer values. A 42-character name keeps its first 30 characters, and the WHERE
            ' filter leaves names of 30 characters or fewer untouched.
            Sql("UPDATE BookTypes SET CurrentBookName = LEFT(CurrentBookName, 30) WHERE LEN(CurrentBookName) > 30")
            ' Same trimming for CurrentVolCertName, with values longer than 10 characters cut to
            ' their first 10.
            Sql("UPDATE BookTypes SET CurrentVolCertName = LEFT(CurrentVolCertName, 10) WHERE LEN(CurrentVolCertName) > 10")
            AlterColumn("dbo.BookTypes", "CurrentBookName", Function(c) c.[String](maxLength:=30, unicode:=True))
            AlterColumn("dbo.BookTypes", "CurrentVolCertName", Function(c) c.[String](maxLength:=10, unicode:=True))

        End Sub


        Public Overrides Sub Down()
            ' Runs in the reverse order of Up; widening a column never fails on existing data.
            AlterColumn("dbo.BookTypes", "CurrentVolCertName", Function(c) c.[String](maxLength:=50, unicode:=True))
            AlterColumn("dbo.BookTypes", "CurrentBookName", Function(c) c.[String](maxLength:=50, unicode:=True))

        End Sub
    End Class
End Namespace
