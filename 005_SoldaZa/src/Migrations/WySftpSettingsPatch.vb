Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    ''' <summary>
    ''' Like the other patches, this migration pairs the EF metadata (Id, Source, Target) with an
    ''' IDBUpdate description, but it changes no schema.
    ''' </summary>
    <GeneratedCodeAttribute("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class WySftpSettingsPatch
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        ''' <summary>
        ''' The manager reads this migration's embedded resources by type, and only the Target entry
        ''' is used.
        ''' </summary>
        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(WySftpSettingsPatch))

        Private Const PATCH_VERSION As String = "2017.3 P6"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                ' This Id must sort after BirthDeathReportKeyPatch's 201707012101431 to keep the
                ' patch order.
                Return "201707012101432_2017_3_P6"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source() As String Implements IMigrationMetadata.Source
            Get
                ' Nothing here means no source model accompanies the migration.
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target() As String Implements IMigrationMetadata.Target
            Get
                ' Nothing is returned if the Target resource is missing.
                Return Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                ' The list is built fresh on each read, and its one entry is labelled with
                ' PATCH_VERSION.
                Dim updates = New List(Of DBUpdate)
                updates.Add(New DBUpdate("Updating WY Titles SFTP settings in Global Options", PATCH_VERSION))
                Return updates
            End Get
        End Property

        ''' <summary>
        ''' Up and Down are empty. Applying the migration still records its Id in the EF migration
        ''' history and lists the description above.
        ''' </summary>
        Public Overrides Sub Up()
        End Sub

        ''' <summary>
        ''' Rolling back removes only the history record, because there is no schema change to undo.
        ''' </summary>
        Public Overrides Sub Down()
        End Sub
    End Class
End Namespace
