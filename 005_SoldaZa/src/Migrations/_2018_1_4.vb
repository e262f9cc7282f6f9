' Sets the fee inputs coded [grantor] and [grantee] to type 'p', which the update description
' calls party, and Down sets them to 't'. UpdateDescriptions reports the change under release
' 2018.1.4.0.
Imports DocuProCommon.POCO
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Common
Imports System.Data.Entity.Migrations

Namespace Migrations

    Public Partial Class _2018_1_4
        Inherits DbMigration
        Implements IDBUpdate

        Private Const RELEASE_VERSION As String = "2018.1.4.0"

        ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim u As New List(Of DBUpdate)
                u.Add(New DBUpdate("Setting grantor and grantee fee items to default to type 'party'", RELEASE_VERSION))
                Return u
            End Get
        End Property

        Public Overrides Sub Up()
            Sql("UPDATE FeeInputs SET [Type] = 'p' WHERE Code IN ('[grantor]','[grantee]')")
        End Sub

        Public Overrides Sub Down()
            ' Down writes 't' to both rows whatever type they had before Up ran.
            Sql("UPDATE FeeInputs SET [Type] = 't' WHERE Code IN ('[grantor]','[grantee]')")
        End Sub

    End Class
End Namespace
