Imports DocuProCommon.POCO
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Common
Imports System.Data.Entity.Migrations

Namespace Migrations

    Public Partial Class _2017_4_P3
        Inherits DbMigration
        Implements IDBUpdate

        ''' <summary>
        ''' A database migration that rewrites the Branded column of every Titles row in upper case,
        ''' and reports one update description stamped with this patch's version string.
        ''' </summary>
        Private Const PATCH_VERSION As String = "2017.4 P3"

        ''' <summary>
        ''' Each read builds a new list holding a single entry, so callers never share or change a
        ''' cached instance.
        ''' </summary>
        ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim u As New List(Of DBUpdate)
                u.Add(New DBUpdate("Updating existing Branded records to upper case", PATCH_VERSION))
                Return u
            End Get
        End Property

        Public Overrides Sub Up()
            ' Touches every title; NULL stays NULL. The earlier casing is not kept, so this cannot
            ' be reversed.
            Sql("UPDATE Titles SET Branded = UPPER(Branded)")
        End Sub

        Public Overrides Sub Down()
        End Sub

    End Class
End Namespace
