' Installs a SQL Server trigger on dbo.Documents that writes audit rows into AuditRecords in the
' separate docupro_auditing database, and Down drops the trigger again. Up passes the whole
' script, GO separators included, to Sql. The trigger does nothing when that auditing database
' does not exist. The metadata members identify the step to Entity Framework, and
' UpdateDescriptions reports it for release 2020.2.0.0.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.4.0")>
    Public NotInheritable Class AddDocumentsAuditTrigger
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        Private ReadOnly Resources As New ResourceManager(GetType(AddDocumentsAuditTrigger))
        Private Const RELEASE_VERSION As String = "2020.2.0.0"

        Public ReadOnly Property UpdateDescriptions As List(Of DocuProCommon.POCO.DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim descriptions As New List(Of DocuProCommon.POCO.DBUpdate)
                descriptions.Add(New DocuProCommon.POCO.DBUpdate("Added database trigger for documents table auditing", RELEASE_VERSION))
                Return descriptions
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadataId As String Implements IMigrationMetadata.Id
            Get
                Return "202001132358022_2020_2_2_1"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadataSource As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadataTarget As String Implements IMigrationMetadata.Target
            Get
                Return Resources.GetString("Target")
            End Get
        End Property

        ''' <summary>
        ''' The trigger sets Type to 1 for an insert (only inserted rows exist), 2 for an update
        ''' (both pseudo-tables have rows) or 3 for a delete. A statement that touches no rows also
        ''' gets 3, but it writes nothing because the join is empty. The script copies inserted and
        ''' deleted into #ins and #del because the statement run by exec cannot see the
        ''' pseudo-tables but can see temp tables of the calling scope. Key columns become a full
        ''' outer join condition such as ' on i.X = d.X', so rows that have only a before image or
        ''' only an after image still appear. A table with no primary key raises an error and
        ''' nothing is written.
        ''' </summary>
        Public Overrides Sub Up()
            ' Each column position is tested against COLUMNS_UPDATED(), which packs eight columns
            ' per byte. For column 10, @char = 9 / 8 + 1 = 2 and @bit = 2^(9 % 8) = 2, so its flag
            ' is the second bit of the second byte. Inserts and deletes skip this test, but their
            ' WHERE clause keeps only the columns in @InsertDeleteColumns, so each inserted or
            ' deleted row yields one DepartmentID record. Updates keep only rows whose old and new
            ' values differ, and a change to or from NULL counts. Deletes read DocNumber from d
            ' because i is NULL for them. UpdateDate joins styles 112 and 114 into 8 + 1 + 12 = 21
            ' characters.
            Sql("
SET ANSI_NULLS ON
GO

SET QUOTED_IDENTIFIER ON
GO

CREATE trigger [dbo].[tr_documents] on [dbo].[Documents] for insert, update, delete
as

If(db_id(N'docupro_auditing') IS NOT NULL)
Begin

declare @bit int ,
	@field int ,
	@maxfield int ,
	@char int ,
	@fieldname varchar(128) ,
	@DataBaseName varchar(128) ,
	@TableName varchar(128) ,
	@PKCols varchar(1000) ,
	@sql varchar(2000), 
	@UpdateDate varchar(21) ,
	@UserName varchar(128) ,
	@Type int ,
	@IdentifyingField varchar(128),
	@PKSelect varchar(1000),
	@InsertDeleteColumns varchar(1000),
	@IdentifyingFieldColumn varchar(128)
	
	select @DataBaseName = db_name()

	-- Update these fields when adding this trigger to a new table
	-------------------------------------------------------------------------------------------------------
	select @TableName = 'documents'
	select @InsertDeleteColumns = '(''DepartmentID'')'
	select @IdentifyingFieldColumn = 'DocNumber'
	-------------------------------------------------------------------------------------------------------

	-- date and user
	select 	@UserName = system_user ,
		@UpdateDate = convert(varchar(8), getdate(), 112) + ' ' + convert(varchar(12), getdate(), 114)

	-- Action
	if exists (select * from inserted)
		if exists (select * from deleted)
			select @Type = 2
		else
			select @Type = 1
	else
		select @Type = 3
	
	-- get list of columns
	select * into #ins from inserted
	select * into #del from deleted
	
	-- Get primary key columns for full outer join
	select	@PKCols = coalesce(@PKCols + ' and', ' on') + ' i.' + c.COLUMN_NAME + ' = d.' + c.COLUMN_NAME
	from	INFORMATION_SCHEMA.TABLE_CONSTRAINTS pk ,
		INFORMATION_SCHEMA.KEY_COLUMN_USAGE c
	where 	pk.TABLE_NAME = @TableName
	and	CONSTRAINT_TYPE = 'PRIMARY KEY'
	and	c.TABLE_NAME = pk.TABLE_NAME
	and	c.CONSTRAINT_NAME = pk.CONSTRAINT_NAME
	
	-- Get primary key select for insert
	select @PKSelect = coalesce(@PKSelect+'+','') + '''<' + COLUMN_NAME + '=''+convert(varchar(100),coalesce(i.' + COLUMN_NAME +',d.' + COLUMN_NAME + '))+''>''' 
	from	INFORMATION_SCHEMA.TABLE_CONSTRAINTS pk ,
		INFORMATION_SCHEMA.KEY_COLUMN_USAGE c
	where 	pk.TABLE_NAME = @TableName
	and	CONSTRAINT_TYPE = 'PRIMARY KEY'
	and	c.TABLE_NAME = pk.TABLE_NAME
	and	c.CONSTRAINT_NAME = pk.CONSTRAINT_NAME
	
	if @PKCols is null
	begin
		raiserror('no PK on table %s', 16, -1, @TableName)
		return
	end
	
	select @field = 0, @maxfield = max(ORDINAL_POSITION) from INFORMATION_SCHEMA.COLUMNS where TABLE_NAME = @TableName
	while @field < @maxfield
	begin
		select @field = min(ORDINAL_POSITION) from INFORMATION_SCHEMA.COLUMNS where TABLE_NAME = @TableName and ORDINAL_POSITION > @field
		select @bit = (@field - 1 )% 8 + 1
		select @bit = power(2,@bit - 1)
		select @char = ((@field - 1) / 8) + 1
		if substring(COLUMNS_UPDATED(),@char, 1) & @bit > 0 or @Type in (1,3)
		begin
			select @fieldname = COLUMN_NAME from INFORMATION_SCHEMA.COLUMNS where TABLE_NAME = @TableName and ORDINAL_POSITION = @field
			select @sql = 		'insert [docupro_auditing].[dbo].AuditRecords (TypeId, DatabaseName, TableName, PrimaryKey, FieldName, OldValue, NewValue, IdentifyingField, UpdateDate, UserName)'
			select @sql = @sql + 	' select ' +  CONVERT(VARCHAR(1), @Type)
			select @sql = @sql + 	',''' + @DatabaseName + ''''
			select @sql = @sql + 	',''' + @TableName + ''''
			select @sql = @sql + 	',' + @PKSelect
			select @sql = @sql + 	',''' + @fieldname + ''''
			select @sql = @sql + 	',convert(varchar(Max),d.' + @fieldname + ')'
			select @sql = @sql + 	',convert(varchar(Max),i.' + @fieldname + ')'
			select @sql = 
			CASE
			When @Type = 3 Then @sql + 	',d.' + @IdentifyingFieldColumn
			Else  @sql + ',i.' + @IdentifyingFieldColumn
			End
			select @sql = @sql + 	',''' + @UpdateDate + ''''
			select @sql = @sql + 	',''' + replace(@UserName, '''', '''''') + ''''
			select @sql = @sql + 	' from #ins i full outer join #del d'
			select @sql = @sql + 	@PKCols
						select @sql =
			Case
			When @Type = 1 Or @Type = 3 Then @sql + ' where ''' + @fieldname + ''' In ' + @InsertDeleteColumns
			Else  @sql + ' where (i.' + @fieldname + ' <> d.' + @fieldname + '
						  or (i.' + @fieldname + ' is null and  d.' + @fieldname + ' is not null) 
						  or (i.' + @fieldname + ' is not null and  d.' + @fieldname + ' is null))' 
			End			
			exec (@sql)
		end
	end

End
GO

ALTER TABLE [dbo].[Documents] ENABLE TRIGGER [tr_documents]
GO
")
        End Sub

        Public Overrides Sub Down()
            ' Rolling back removes only the trigger, so AuditRecords rows already written in
            ' docupro_auditing stay as they are.
            Sql("Drop Trigger [tr_documents]")
        End Sub
    End Class
End Namespace
