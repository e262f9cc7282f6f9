Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Data.Entity.Migrations.Model
Imports System.Reflection
Imports System.Text
Imports DocuProCommon.Criteria
Imports DocuProCommon.POCO
Imports DocuProSecUtil
Imports SoldaZa.DAL
Imports SoldaZa.Data
Imports Xunit

Public Class MigrationsTests

    Private Shared ReadOnly _migrations As List(Of DbMigration) =
        (From t In GetType(SoldaZa.Migrations.IDBUpdate).Assembly.GetTypes()
         Where GetType(DbMigration).IsAssignableFrom(t) AndAlso Not t.IsAbstract
         Select CType(Activator.CreateInstance(t), DbMigration)).ToList()

    ''' <summary>
    ''' The pending-update list: the migrator of Seed's configuration gives the pending migration
    ''' Ids (all of them on a new store), and each migration's UpdateDescriptions is read by
    ''' reflection, in Id order.
    ''' </summary>
    <Fact>
    Public Sub PendingMigrationsListTheirUpdateDescriptions()
        Dim pending = New DbMigrator(New SoldaZa.Migrations.Configuration()).GetPendingMigrations().ToList()
        Assert.Equal(113, pending.Count)
        Assert.Equal("201611141903349_Initial", pending.First())
        Assert.Equal("202103120510342_2021_1_P5_ModelSync", pending.Last())

        Dim updates As New List(Of DBUpdate)
        Dim listing = 0
        For Each id In pending
            Dim migration = _migrations.Single(Function(m) CType(m, IMigrationMetadata).Id = id)
            Dim prop = migration.GetType().GetProperty("UpdateDescriptions")
            ' _2018_1_P3_MigrationSync alone lists nothing: it is no IDBUpdate.
            If prop Is Nothing Then Continue For
            listing += 1
            Dim descriptions As List(Of DBUpdate) = prop.GetValue(migration, Nothing)
            Assert.All(descriptions, Sub(u) Assert.False(String.IsNullOrWhiteSpace(u.Description) OrElse String.IsNullOrWhiteSpace(u.ReleaseVersion), migration.GetType().Name))
            updates.AddRange(descriptions)
        Next

        Assert.Equal(112, listing)
        Assert.Contains(updates, Function(u) u.Description = "Adding additional race value for WY counties" AndAlso u.ReleaseVersion = "2017.3 P2")
        ' The text comes from the WidgetCatalogs enum's Description.
        Assert.Contains(updates, Function(u) u.Description = "Creating eRecording Catalog")
    End Sub

    ''' <summary>
    ''' The BirthAndDeath foreign key defaults existing rows to MaritalStatus 0, so the rows the
    ''' migration inserts from the enum must include 0.
    ''' </summary>
    <Fact>
    Public Sub MaritalStatusMigrationInsertsTheRowTheDefaultPointsAt()
        Dim migration = _migrations.Single(Function(m) m.GetType().Name = "_2018_4_P1")
        migration.Up()
        Dim operations = CType(GetType(DbMigration).GetProperty("Operations", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(migration), IEnumerable(Of MigrationOperation))
        Dim inserts = operations.OfType(Of SqlOperation)().Select(Function(o) o.Sql).Where(Function(s) s.Contains("INSERT INTO [dbo].[MaritalStatus]")).ToList()

        Assert.Contains("VAlUES(0, 'Unknown')", inserts.First())
        Assert.Equal([Enum].GetValues(GetType(DocuProCommon.Enums.MaritalStatus)).Length, inserts.Count)
    End Sub

    ''' <summary>Down deletes the FieldOptions rows that Up inserts, so Up can run again.</summary>
    <Fact>
    Public Sub Release2017Point2DownDeletesTheFieldOptionsUpInserts()
        Dim migration = _migrations.Single(Function(m) m.GetType().Name = "Release2017Point2Migration")
        migration.Down()
        Dim operations = CType(GetType(DbMigration).GetProperty("Operations", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(migration), IEnumerable(Of MigrationOperation))
        Assert.Contains("DELETE FROM [dbo].[FieldOptions] WHERE [FormID] = 1 AND [FieldID] IN (23, 24, 25)", operations.OfType(Of SqlOperation)().Select(Function(o) o.Sql))
    End Sub

    ''' <summary>
    ''' An option added or set with an encryption key is stored as the encrypted Base64 of its UTF-8
    ''' text, so a reader decrypts and then Base64-decodes it.
    ''' </summary>
    <Fact>
    Public Sub OptionAddedWithAKeyIsStoredEncrypted()
        TestStore.Create(New DocuProDataContext())
        Dim optionsDal As New OptionsDal()
        optionsDal.AddOption(New OptionCriteria With {.OptionKey = "TitlesFTPPassword", .OptionValue = "s3cret ä", .EncryptionKey = "<OPTION_ENCRYPTION_KEY>"})

        Dim stored = optionsDal.GetOptionValue(New OptionCriteria("TitlesFTPPassword"))
        Assert.NotEqual("s3cret ä", stored)
        Dim decrypted = New Security().Decrypt(stored, "<OPTION_ENCRYPTION_KEY>")
        Assert.Equal("s3cret ä", Encoding.UTF8.GetString(Convert.FromBase64String(decrypted)))

        optionsDal.SetOption(New OptionCriteria With {.OptionKey = "TitlesFTPPassword", .OptionValue = "n3w ö", .EncryptionKey = "<OPTION_ENCRYPTION_KEY>"})
        decrypted = New Security().Decrypt(optionsDal.GetOptionValue(New OptionCriteria("TitlesFTPPassword")), "<OPTION_ENCRYPTION_KEY>")
        Assert.Equal("n3w ö", Encoding.UTF8.GetString(Convert.FromBase64String(decrypted)))
    End Sub

End Class
