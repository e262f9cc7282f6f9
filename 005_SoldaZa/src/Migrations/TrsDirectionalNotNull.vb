' Makes the TRS township and range direction columns required Varchar(1) columns with a default of
' ''. Up first replaces existing nulls with ''. On rollback, the defaults are dropped and both
' columns become nullable again. Up and Down each send one multi-statement SQL string. The fixed
' constraint names let Down find what Up created. The migration also reports one update
' description tagged with RELEASE_VERSION.
Namespace Migrations
<System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.4.0")>
Public NotInheritable Class TrsDirectionalNotNull
    Inherits System.Data.Entity.Migrations.DbMigration
    Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata
    Implements IDBUpdate

    Private ReadOnly Resources As New System.Resources.ResourceManager(GetType(TrsDirectionalNotNull))
    Private Const RELEASE_VERSION As String = "2020.4.0.0"

    Private ReadOnly Property IMigrationMetadataId As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Id
        Get
            Return "202007081815500_2020_4_1_3"
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadataSource As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Source
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadataTarget As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Target
        Get
            Return Resources.GetString("Target")
        End Get
    End Property


    ''' <summary>
    ''' A fresh one-entry list is built on each read.
    ''' </summary>
    Public ReadOnly Property UpdateDescriptions() As List(Of DocuProCommon.POCO.DBUpdate) Implements IDBUpdate.UpdateDescriptions
        Get
            Dim updates As New List(Of DocuProCommon.POCO.DBUpdate)

            updates.Add(New DocuProCommon.POCO.DBUpdate("Updated TRS tables to remove null values for directional values", RELEASE_VERSION))

            Return updates
        End Get
    End Property


    Public Overrides Sub Up()
        ' The null-to-'' updates must run first, because ALTER COLUMN ... NOT NULL fails while any
        ' row still holds null. The DEFAULT constraints then give '' to inserts that leave out
        ' either column. The constraints are named explicitly so that Down can drop them by name.
        Sql("Update [TRS] Set [TwpDir] = '' Where [TwpDir] Is Null
                 Update [TRS] Set [RgeDir] = '' Where [RgeDir] Is Null

                ALTER TABLE [TRS]
                ALTER COLUMN [TwpDir] Varchar(1) NOT NULL

                ALTER TABLE [TRS]
                ALTER COLUMN [RgeDir] Varchar(1) NOT NULL

                ALTER TABLE [TRS] ADD CONSTRAINT DF_TwpDir DEFAULT '' FOR [TwpDir]
                ALTER TABLE [TRS] ADD CONSTRAINT DF_RgeDir DEFAULT '' FOR [RgeDir]")
    End Sub

    Public Overrides Sub Down()
        ' The constraints are dropped by the names Up gave them, and the columns become nullable
        ' again. The '' values Up wrote stay as they are and are not turned back into nulls.
        Sql("ALTER TABLE [TRS] DROP CONSTRAINT DF_TwpDir
            ALTER TABLE [TRS] DROP CONSTRAINT DF_RgeDir

                ALTER TABLE [TRS]
                ALTER COLUMN [TwpDir] Varchar(1)

                ALTER TABLE [TRS]
                ALTER COLUMN [RgeDir] Varchar(1)")
    End Sub
End Class
End Namespace
