' Adds a security key in the eRecording key group that controls lightening and darkening of
' eRecording images, and on rollback removes it together with its role assignments. Entity
' Framework uses the Id and Target metadata to order and record the step, and UpdateDescriptions
' labels it with release 2019.2.0.0.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class _2019_2_0_2
        Inherits DbMigration

        Implements IMigrationMetadata
        Implements IDBUpdate

        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(_2019_2_0_2))
        Private Const RELEASE_VERSION As String = "2019.2.0.0"

        Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
            Get
                Return "201901211523421_2019_2_0_2"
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
                ' A new list is built on every read, holding the one description for this
                ' migration.
                Dim Updates As New List(Of DBUpdate)

                Updates.Add(New DBUpdate("Added new security key for lightening and darkening eRecording images", RELEASE_VERSION))

                Return Updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' KeyGroupID comes from each KeyGroups row named eRecording, so the number of keys
            ' inserted equals the number of such groups, and none are inserted when there is no
            ' such group.
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'eRecording_AllowLightenDarken', KeyGroupID, 'Lighten/Darken Image', '', 0 FROM KeyGroups WHERE GroupName = 'eRecording'")
        End Sub

        Public Overrides Sub Down()
            ' RoleKeys rows are deleted before the key so that none is left referencing a KeyID
            ' missing from Keys.
            Sql("DELETE FROM RoleKeys WHERE KeyID = 'eRecording_AllowLightenDarken'")
            Sql("DELETE FROM Keys WHERE KeyID = 'eRecording_AllowLightenDarken'")
        End Sub
    End Class
End Namespace
