' Adds an integer BrandCodeId column to Titles, indexed and keyed to TitleBrands.ID, and a string
' EmailSignature column to Users. It then fills BrandCodeId from the existing brand text columns
' in three UPDATEs, going from the strictest match to the loosest. The second and third UPDATEs
' only touch rows that are still NULL. Down removes the key and index before it drops the columns.
Imports DocuProCommon.POCO
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Common
Imports System.Data.Entity.Migrations

Namespace Migrations

    Public Partial Class _2018_1_4_1
        Inherits DbMigration
        Implements IDBUpdate

        Private Const RELEASE_VERSION As String = "2018.1.4.0"

        ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim u As New List(Of DBUpdate)
                u.Add(New DBUpdate("Adding BrandCodeId column to Titles", RELEASE_VERSION))
                u.Add(New DBUpdate("Updating BrandCodeId to matching Title Brands", RELEASE_VERSION))
                u.Add(New DBUpdate("Adding EmailSignature column to Users", RELEASE_VERSION))
                Return u
            End Get
        End Property

        Public Overrides Sub Up()
            ' The columns are added first because the index, the foreign key and the UPDATEs below
            ' all need BrandCodeId to exist.
            AddColumn("dbo.Titles", "BrandCodeId", Function(c) c.Int())
            AddColumn("dbo.Users", "EmailSignature", Function(c) c.String())

            CreateIndex("dbo.Titles", "BrandCodeId")
            AddForeignKey("dbo.Titles", "BrandCodeId", "dbo.TitleBrands", "ID")

            ' The first pass needs Alpha, Name and Code to match. For example, a title whose alpha
            ' and code match but whose Branded text differs stays NULL here, and the next pass
            ' picks it up if an active brand matches.
            Sql("UPDATE Titles SET BrandCodeId = TB.ID FROM Titles T INNER JOIN TitleBrands TB ON TB.Alpha = T.BrandAlpha AND TB.Name = T.Branded AND TB.Code = T.BrandCode")

            'If there's no match from above then grab the Code from the first record with matching alpha
            Sql("UPDATE Titles SET BrandCodeId = (SELECT TOP 1 ID FROM TitleBrands TB WHERE TB.Alpha = Titles.BrandAlpha AND TB.Code = Titles.BrandCode AND TB.Active = 1) WHERE BrandCodeId IS NULL")

            'If there's no match from above then grab the first active record with matching Code
            Sql("UPDATE Titles SET BrandCodeId = (SELECT TOP 1 ID FROM TitleBrands TB WHERE TB.Code = Titles.BrandCode AND TB.Active = 1) WHERE BrandCodeId IS NULL")

        End Sub

        Public Overrides Sub Down()
            ' The steps run in reverse of Up, since the foreign key and index must be dropped
            ' before the BrandCodeId column can go.
            DropForeignKey("dbo.Titles", "BrandCodeId", "dbo.TitleBrands")
            DropIndex("dbo.Titles", New String() {"BrandCodeId"})
            DropColumn("dbo.Users", "EmailSignature")
            DropColumn("dbo.Titles", "BrandCodeId")
        End Sub

    End Class
End Namespace
