' Splits Missouri zip codes stored under the county 'SAINT LOUIS' into 'SAINT LOUIS CITY' and
' 'SAINT LOUIS COUNTY', and merges them back on rollback. Every statement first checks the Options
' row office_state for 'MO', so databases for other states are left unchanged. Up and Down use the
' same two zip lists, which share no zip, so the order of the two statements does not change the
' result. UpdateDescriptions returns one entry tagged with RELEASE_VERSION.
Imports System.CodeDom.Compiler
Imports System.Data.Entity
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class UpdateMissouriZipCountyNames
        Inherits DbMigration
        Implements IMigrationMetadata, IDBUpdate

        Private ReadOnly Resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(UpdateMissouriZipCountyNames))

        Private Const RELEASE_VERSION As String = "2019.4.0.0"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                Return "201909251419571_2019_4_7_1"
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
                updates.Add(New DBUpdate("Updated some zip code records for MO county exports (ignored for non-Missouri counties).", RELEASE_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' The inner check on 63101, which is itself in the list, lets the update run only
            ' while that zip still reads 'SAINT LOUIS'. After a first run it reads 'SAINT LOUIS
            ' CITY', so a second run skips. If 63101 is missing or already changed, none of the
            ' listed zips are updated.
            Sql("IF EXISTS(SELECT OptionId FROM Options WHERE OptionKey = 'office_state' AND OptionValue = 'MO') BEGIN IF EXISTS (SELECT ZipCodeID FROM ZipCodes WHERE Zip = '63101' AND County = 'SAINT LOUIS') BEGIN UPDATE ZipCodes SET County = 'SAINT LOUIS CITY' WHERE Zip IN ('63101', '63102', '63103', '63104', '63106', '63107', '63108', '63109', '63110', '63111', '63112', '63113', '63115', '63116', '63118', '63120', '63139', '63147', '63150', '63155', '63156', '63158', '63160', '63163', '63164', '63166', '63169', '63171', '63177', '63178', '63179', '63188', '63190', '63195', '63197', '63199') END END")

            ' This uses the same guard, keyed on 63001 from the second list, which becomes 'SAINT
            ' LOUIS COUNTY'. The two guards are independent, so one list can be updated while the
            ' other is skipped.
            Sql("IF EXISTS(SELECT OptionId FROM Options WHERE OptionKey = 'office_state' AND OptionValue = 'MO') BEGIN IF EXISTS (SELECT ZipCodeID FROM ZipCodes WHERE Zip = '63001' AND County = 'SAINT LOUIS') BEGIN UPDATE ZipCodes SET County = 'SAINT LOUIS COUNTY' WHERE Zip IN ('63001', '63011', '63021', '63022', '63024', '63044', '63017', '63005', '63006', '63045', '63025', '63026', '63099', '63031', '63032', '63033', '63034', '63038', '63040', '63042', '63043', '63074', '63105', '63114', '63117', '63119', '63121', '63122', '63123', '63124', '63125', '63126', '63127', '63128', '63129', '63130', '63131', '63132', '63133', '63134', '63135', '63136', '63137', '63138', '63140', '63141', '63143', '63144', '63145', '63146', '63151', '63157', '63167', '63180', '63182', '63196', '63198', '63088') END END")
        End Sub

        Public Overrides Sub Down()
            ' Down has no zip check. In a Missouri database, every listed zip is set to 'SAINT
            ' LOUIS' whatever county it currently holds, including zips that Up skipped.
            Sql("IF EXISTS(SELECT OptionId FROM Options WHERE OptionKey = 'office_state' AND OptionValue = 'MO') BEGIN UPDATE ZipCodes SET County = 'SAINT LOUIS' WHERE Zip IN ('63101', '63102', '63103', '63104', '63106', '63107', '63108', '63109', '63110', '63111', '63112', '63113', '63115', '63116', '63118', '63120', '63139', '63147', '63150', '63155', '63156', '63158', '63160', '63163', '63164', '63166', '63169', '63171', '63177', '63178', '63179', '63188', '63190', '63195', '63197', '63199') END")
            ' Reverses the second list the same way, so both lists end up under the single county
            ' name.
            Sql("IF EXISTS(SELECT OptionId FROM Options WHERE OptionKey = 'office_state' AND OptionValue = 'MO') BEGIN UPDATE ZipCodes SET County = 'SAINT LOUIS' WHERE Zip IN ('63001', '63011', '63021', '63022', '63024', '63044', '63017', '63005', '63006', '63045', '63025', '63026', '63099', '63031', '63032', '63033', '63034', '63038', '63040', '63042', '63043', '63074', '63105', '63114', '63117', '63119', '63121', '63122', '63123', '63124', '63125', '63126', '63127', '63128', '63129', '63130', '63131', '63132', '63133', '63134', '63135', '63136', '63137', '63138', '63140', '63141', '63143', '63144', '63145', '63146', '63151', '63157', '63167', '63180', '63182', '63196', '63198', '63088') END")
        End Sub
    End Class
End Namespace
