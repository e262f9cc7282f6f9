' Replaces the body of the tr_parties audit trigger on Parties, and Down sends a second body back
' over it. Both bodies write rows into AuditRecords in the brateno_auditing database. They build
' each insert as dynamic SQL from INFORMATION_SCHEMA metadata, one per audited column. The two
' bodies differ only in the identifying-field subquery, which Up reads with SELECT DISTINCT and
' Down without it. UpdateDescriptions pairs a description with the release constant. The
' IMigrationMetadata properties give Entity Framework the Id that orders this migration, no source
' model, and the target model kept as a resource.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    ''' <summary>
    ''' Marks the class as produced by the Entity Framework 6 migration tooling. It inherits
    ''' DbMigration for Up and Down and adds IDBUpdate for the description list.
    ''' </summary>
    <GeneratedCode("EntityFramework.Migrations", "6.4.0")>
    Public NotInheritable Class PartiesAuditTriggerMigration
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate


        ''' <summary>
        ''' Looks up resources by this class's type; IMigrationMetadata_Target reads its 'Target'
        ''' string from here on each access.
        ''' </summary>
        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(PartiesAuditTriggerMigration))
                
        ''' <summary>
        ''' Release label paired with the description text in UpdateDescriptions.
        ''' </summary>
        Const RELEASE_VERSION As String = "2020.2.0.0"

        ''' <summary>
        ''' Each read builds a new list holding one DBUpdate, so a caller that changes the returned
        ''' list does not affect later reads.
        ''' </summary>
        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim obj As New List(Of DBUpdate)
                obj.Add(new DBUpdate("Fixed issue with Parties auditing trigger when deleting multiple parties in one statement.", RELEASE_VERSION))

                Return obj
            End Get
        End Property
        
        Public Overrides Sub Up()
            ' The body runs only when the brateno_auditing database exists. ALTER TRIGGER must
            ' open its own batch, which is why the GO lines are there, and tr_parties must already
            ' exist. @Type is 1 for insert, 2 for update and 3 for delete. A statement that
            ' touches no rows leaves both pseudo-tables empty and gets 3. inserted and deleted are
            ' copied to #ins and #del because the exec'd dynamic SQL cannot read the pseudo-tables
            ' but does see temp tables made by its caller. @UpdateDate joins styles 112 and 114
            ' into yyyymmdd hh:mi:ss:mmm, which is 8 + 1 + 12 = 21 characters and fills
            ' varchar(21).
            Sql("
/****** Object:  Trigger [dbo].[tr_parties]    Script Date: 2/14/2020 9:08:49 AM ******/
SET ANSI_NULLS ON
GO
SET QUOTED_IDENTIFIER ON
GO
ALTER trigger [dbo].[tr_parties] on [dbo].[Parties] for insert, update, delete
as

If(db_id(N'brateno_auditing') IS NOT NULL)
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
	@identifyingFieldSql varchar(2000),
	@UpdateDate varchar(21) ,
	@UserName varchar(128) ,
	@Type int ,
	@IdentifyingField varchar(128),
	@PKSelect varchar(1000),
	@InsertDeleteColumns varchar(1000),
	@IdentifyingFieldColumn varchar(128),
	@IdentifyingFieldForeignKey varchar(128),
	@IdentifyingFieldForeignKeyTable varchar(128),
	@IdentifyingFieldForeignKeyColumn varchar(128),
	@IdentifyingFieldValue varchar(128)	
	
	select @DataBaseName = db_name()

	-- Update these fields when adding this trigger to a new table
	-------------------------------------------------------------------------------------------------------
	select @TableName = 'Parties'
	select @InsertDeleteColumns = '(''PartyName'')'
	select @IdentifyingFieldColumn = 'DocNumber'
	select @IdentifyingFieldForeignKey = 'DocID'
	select @IdentifyingFieldForeignKeyTable = 'Documents'
	select @IdentifyingFieldForeignKeyColumn = 'DocID'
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

		DECLARE @deleteTable XML = (SELECT * FROM #del FOR XML AUTO)
		DECLARE @insertTable XML = (SELECT * FROM #ins FOR XML AUTO)

		if @IdentifyingFieldForeignKey = ''
			BEGIN
				if @Type = 1 OR @Type = 2
					select @identifyingFieldSql = ',i.' + @IdentifyingFieldColumn
				else 
					select @identifyingFieldSql =  ',d.' + @IdentifyingFieldColumn
			END
		ELSE
			BEGIN
				if @Type = 1 OR @Type = 2
					select @identifyingFieldSql = ', (SELECT DISTINCT ' + @IdentifyingFieldForeignKeyTable + '.' + @IdentifyingFieldColumn + ' FROM ' + @IdentifyingFieldForeignKeyTable + ' WHERE ' + 'i.' + @IdentifyingFieldForeignKey + ' = ' + @IdentifyingFieldForeignKeyTable + '.' + @IdentifyingFieldForeignKeyColumn + ')'
				else 
					select @identifyingFieldSql = ', (SELECT DISTINCT ' + @IdentifyingFieldForeignKeyTable + '.' + @IdentifyingFieldColumn + ' FROM ' + @IdentifyingFieldForeignKeyTable + ' WHERE ' + 'd.' + @IdentifyingFieldForeignKey + ' = ' + @IdentifyingFieldForeignKeyTable + '.' + @IdentifyingFieldForeignKeyColumn  + ')'
			END
		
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
				select @sql = 		'insert [brateno_auditing].[dbo].AuditRecords (TypeId, DatabaseName, TableName, PrimaryKey, FieldName, OldValue, NewValue, IdentifyingField, UpdateDate, UserName)'
				select @sql = @sql + 	' select ' +  CONVERT(VARCHAR(1), @Type)
				select @sql = @sql + 	',''' + @DatabaseName + ''''
				select @sql = @sql + 	',''' + @TableName + ''''
				select @sql = @sql + 	',' + @PKSelect
				select @sql = @sql + 	',''' + @fieldname + ''''
				select @sql = @sql + 	',convert(varchar(Max),d.' + @fieldname + ')'
				select @sql = @sql + 	',convert(varchar(Max),i.' + @fieldname + ')'
				select @sql = @sql + 	@identifyingFieldSql				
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
				print(@sql)		
				exec (@sql)
			end
		end
	End")

        End Sub
        
        Public Overrides Sub Down()
            ' The column loop walks ordinals up to the highest ordinal of Parties and maps each
            ' one to a byte and a bit of COLUMNS_UPDATED(). Ordinal 10 gives @bit = (9 % 8) + 1 =
            ' 2, mask power(2, 1) = 2, and @char = 9 / 8 + 1 = 2, so byte 2 is tested against 2.
            ' Inserts and deletes skip this test, but their WHERE passes only names listed in
            ' @InsertDeleteColumns, so they audit PartyName alone. Updates get a row for each
            ' changed column, counting a change to or from null, with OldValue from d and NewValue
            ' from i.
            Sql("/****** Object:  Trigger [dbo].[tr_parties]    Script Date: 2/14/2020 9:08:49 AM ******/
SET ANSI_NULLS ON
GO
SET QUOTED_IDENTIFIER ON
GO
ALTER trigger [dbo].[tr_parties] on [dbo].[Parties] for insert, update, delete
as

If(db_id(N'brateno_auditing') IS NOT NULL)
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
	@identifyingFieldSql varchar(2000),
	@UpdateDate varchar(21) ,
	@UserName varchar(128) ,
	@Type int ,
	@IdentifyingField varchar(128),
	@PKSelect varchar(1000),
	@InsertDeleteColumns varchar(1000),
	@IdentifyingFieldColumn varchar(128),
	@IdentifyingFieldForeignKey varchar(128),
	@IdentifyingFieldForeignKeyTable varchar(128),
	@IdentifyingFieldForeignKeyColumn varchar(128),
	@IdentifyingFieldValue varchar(128)	
	
	select @DataBaseName = db_name()

	-- Update these fields when adding this trigger to a new table
	-------------------------------------------------------------------------------------------------------
	select @TableName = 'Parties'
	select @InsertDeleteColumns = '(''PartyName'')'
	select @IdentifyingFieldColumn = 'DocNumber'
	select @IdentifyingFieldForeignKey = 'DocID'
	select @IdentifyingFieldForeignKeyTable = 'Documents'
	select @IdentifyingFieldForeignKeyColumn = 'DocID'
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

		DECLARE @deleteTable XML = (SELECT * FROM #del FOR XML AUTO)
		DECLARE @insertTable XML = (SELECT * FROM #ins FOR XML AUTO)

		if @IdentifyingFieldForeignKey = ''
			BEGIN
				if @Type = 1 OR @Type = 2
					select @identifyingFieldSql = ',i.' + @IdentifyingFieldColumn
				else 
					select @identifyingFieldSql =  ',d.' + @IdentifyingFieldColumn
			END
		ELSE
			BEGIN
				if @Type = 1 OR @Type = 2
					select @identifyingFieldSql = ', (SELECT ' + @IdentifyingFieldForeignKeyTable + '.' + @IdentifyingFieldColumn + ' FROM ' + @IdentifyingFieldForeignKeyTable + ' WHERE ' + 'i.' + @IdentifyingFieldForeignKey + ' = ' + @IdentifyingFieldForeignKeyTable + '.' + @IdentifyingFieldForeignKeyColumn + ')'
				else 
					select @identifyingFieldSql = ', (SELECT ' + @IdentifyingFieldForeignKeyTable + '.' + @IdentifyingFieldColumn + ' FROM ' + @IdentifyingFieldForeignKeyTable + ' WHERE ' + 'd.' + @IdentifyingFieldForeignKey + ' = ' + @IdentifyingFieldForeignKeyTable + '.' + @IdentifyingFieldForeignKeyColumn  + ')'
			END
		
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
				select @sql = 		'insert [brateno_auditing].[dbo].AuditRecords (TypeId, DatabaseName, TableName, PrimaryKey, FieldName, OldValue, NewValue, IdentifyingField, UpdateDate, UserName)'
				select @sql = @sql + 	' select ' +  CONVERT(VARCHAR(1), @Type)
				select @sql = @sql + 	',''' + @DatabaseName + ''''
				select @sql = @sql + 	',''' + @TableName + ''''
				select @sql = @sql + 	',' + @PKSelect
				select @sql = @sql + 	',''' + @fieldname + ''''
				select @sql = @sql + 	',convert(varchar(Max),d.' + @fieldname + ')'
				select @sql = @sql + 	',convert(varchar(Max),i.' + @fieldname + ')'
				select @sql = @sql + 	@identifyingFieldSql				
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
				print(@sql)		
				exec (@sql)
			end
		end
	End
")
        End Sub
        
        ''' <summary>
        ''' Entity Framework orders migrations by this Id and records it once the migration is
        ''' applied. It must therefore stay unique and unchanged after any database has run this
        ''' migration.
        ''' </summary>
        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                Return "202002141614024_2020_2_4_3"
            End Get
        End Property
        
        ''' <summary>
        ''' Returning Nothing means no source model snapshot is supplied for this migration.
        ''' </summary>
        Private ReadOnly Property IMigrationMetadata_Source() As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property
        
        ''' <summary>
        ''' Target model used by Entity Framework's model comparison, read from the 'Target'
        ''' resource through the ResourceManager field.
        ''' </summary>
        Private ReadOnly Property IMigrationMetadata_Target() As String Implements IMigrationMetadata.Target
            Get
                Return Resources.GetString("Target")
            End Get
        End Property
    End Class
End Namespace
