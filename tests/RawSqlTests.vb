Imports System.Data.SqlClient
Imports DocuProCommon.Entities
Imports DocuProCommon.Entities.DocuproAuditing
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' The raw SQL the DALs send, as they send it (same text, same parameters), gets its SQL Server effect on the
''' in-memory store through the stand-in stubs/SqlServerOnEffort that tests/App.config registers.
''' </summary>
Public Class RawSqlTests

    Private Const ConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=RawSqlTests"
    Private Const AuditingConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=RawSqlTestsAuditing"

    Shared Sub New()
        Using ctx As New DocuProDataContext(ConnectionString) : ctx.Database.CreateIfNotExists() : End Using
        Using ctx As New DocuproAuditingDataContext(AuditingConnectionString) : ctx.Database.CreateIfNotExists() : End Using
    End Sub

    ''' <summary>AuditingDal.DeleteAuditRecords: only the older records of the named database go, in its transaction.</summary>
    <Fact>
    Public Sub AuditPurgeDeletesOlderRecordsOfTheDatabase()
        Using ctx As New DocuproAuditingDataContext(AuditingConnectionString)
            ctx.AuditRecordEntities.AddRange({
                New AuditRecordEntity With {.DatabaseName = "DocuPro", .TableName = "Old", .UpdateDate = #2020-01-01#},
                New AuditRecordEntity With {.DatabaseName = "DocuPro", .TableName = "New", .UpdateDate = #2024-01-01#},
                New AuditRecordEntity With {.DatabaseName = "Other", .TableName = "OtherOld", .UpdateDate = #2020-01-01#}})
            ctx.SaveChanges()
        End Using
        Using context As New DocuproAuditingDataContext(AuditingConnectionString)
            Using dbContextTransaction = context.Database.BeginTransaction()
                Dim iQuery = "DELETE FROM AuditRecords WHERE UpdateDate < @p0 And DatabaseName = @p1"
                Assert.Equal(1, context.Database.ExecuteSqlCommand(iQuery, #2023-01-01#, "DocuPro"))
                dbContextTransaction.Commit()
            End Using
        End Using
        Using ctx As New DocuproAuditingDataContext(AuditingConnectionString)
            Assert.Equal({"New", "OtherOld"}, ctx.AuditRecordEntities.Select(Function(r) r.TableName).OrderBy(Function(n) n).ToArray())
        End Using
    End Sub

    ''' <summary>UtilitiesDal look-ups: field lengths, server date, version, migrations; the server-only statements run.</summary>
    <Fact>
    Public Sub ServerLookUpsAnswer()
        Using db As New DocuProDataContext(ConnectionString)
            Assert.Equal(CShort(30), db.Database.SqlQuery(Of Short)("SELECT COL_LENGTH('dbo.DocInstruments', 'Book')").SingleOrDefault)
            Dim now = db.Database.SqlQuery(Of DateTime)("SELECT getdate()").AsEnumerable.FirstOrDefault
            Assert.InRange(now, DateTime.Now.AddMinutes(-1), DateTime.Now.AddMinutes(1))
            Assert.Contains("SQL Server", db.Database.SqlQuery(Of String)("SELECT @@Version").SingleOrDefault)
            Dim sql As String = "IF (EXISTS (SELECT * " &
                "FROM INFORMATION_SCHEMA.TABLES " &
                "WHERE TABLE_SCHEMA = 'dbo'" &
                " AND  TABLE_NAME = '__MigrationHistory')) " &
                "BEGIN SELECT COUNT([MigrationId]) FROM [__MigrationHistory] END ELSE BEGIN SELECT 0 END"
            Console.WriteLine("migrations: " & db.Database.SqlQuery(Of Integer)(sql).SingleOrDefault)
            db.Database.ExecuteSqlCommand(System.Data.Entity.TransactionalBehavior.DoNotEnsureTransaction, "BACKUP DATABASE @databaseName TO DISK = @backupFilePath WITH FORMAT, MEDIANAME='DocuProBackups', NAME = @backupName",
                                          New SqlParameter("@databaseName", "DocuPro"), New SqlParameter("@backupFilePath", "/tmp/x.bak"), New SqlParameter("@backupName", "Full backup of DocuPro"))
        End Using
    End Sub

End Class
