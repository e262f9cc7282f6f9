' Adds a global license_export_only_recorded option with a default of False, then sets it to True
' when the license_control_type option equals the single control type. The INSERT must run first,
' because the conditional script only updates an existing row. UpdateDescriptions reports the
' change under this class's release version.
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Common
Imports System.Data.Entity.Migrations
Imports System.Text

Namespace Migrations

    Public Partial Class _2018_1_3_1
        Inherits DbMigration
        Implements IDBUpdate

        Private Const RELEASE_VERSION As String = "2018.1.3.0"

        ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim u As New List(Of DBUpdate)
                u.Add(New DBUpdate("Adding Export only Recorded Licenses option for Marriage Licenses", RELEASE_VERSION))
                Return u
            End Get
        End Property

        Public Overrides Sub Up()
            Dim sql As New StringBuilder

            ' DeptID and UserID of 0 make this one shared row rather than a per-department or
            ' per-user setting.
            MyBase.Sql("INSERT INTO OPTIONS (DeptID, UserID, OptionKey, OptionValue) VALUES (0, 0, 'license_export_only_recorded', 'False')")

            ' If no license_control_type row exists, the subquery yields NULL, the IF is false,
            ' and the option stays False.
            sql.AppendLine("IF (Select OptionValue FROM Options WHERE OptionKEy = 'license_control_type') = " & Control.ControlType.SingleType)
            sql.AppendLine("BEGIN")
            sql.AppendLine("UPDATE Options SET OptionValue = 'True' WHERE OptionKey = 'license_export_only_recorded'")
            sql.AppendLine("END")

            MyBase.Sql(sql.ToString)

        End Sub

        Public Overrides Sub Down()

        End Sub

    End Class
End Namespace
