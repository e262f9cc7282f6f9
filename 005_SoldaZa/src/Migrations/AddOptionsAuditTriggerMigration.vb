' Installs an SQL Server trigger on Options that writes one row per affected column into
' AuditRecords in a separate docupro_auditing database. The trigger does nothing when that
' database is absent. Options whose key appears in ExcludedOptionKeys are skipped, so that table
' must already exist. Down drops the trigger.
Imports System
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Partial Public NotInheritable Class AddOptionsAuditTriggerMigration
        Inherits DbMigration
        Implements IDBUpdate
        Const RELEASE_VERSION As String = "2020.1.0.0"
        Public ReadOnly Property UpdateDescriptions() As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim descriptions As List(Of DBUpdate) = New List(Of DBUpdate)
                descriptions.Add(New DBUpdate("Added database trigger for options table auditing", RELEASE_VERSION))
                Return descriptions
            End Get
        End Property

        ''' <summary>
        ''' The trigger sets Type to 1 for an insert, 2 for an update and 3 for a delete, depending
        ''' on which of inserted and deleted hold rows. It copies both into temp tables so the
        ''' dynamic SQL run by exec can read them. From the primary-key metadata it builds a join
        ''' clause such as " on i.K = d.K" and PrimaryKey text such as "&lt;K=value&gt;". If the
        ''' table has no primary key, it raises an error and returns.
        ''' </summary>
        Public Overrides Sub Up()
            ' The loop walks the columns by ORDINAL_POSITION and tests COLUMNS_UPDATED, which
            ' packs eight columns per byte. For column 10, the byte is (10-1)/8+1 = 2 and the bit
            ' is 2^((10-1)%8) = 2. On an insert or delete every column passes the test, but the
            ' WHERE clause keeps only OptionValue, Workstation and UserId. On an update a row is
            ' written only where the old and new values differ, counting changes to or from null.
            ' IdentifyingField takes OptionKey from the deleted row on a delete and from the
            ' inserted row otherwise.
            Sql("
                SET ANSI_NULLS ON
GO

SET QUOTED_IDENTIFIER ON
GO

CREATE trigger [dbo].[tr_options] on [dbo].[Options] for insert, update, delete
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
	@PKSelect varchar(1000)
	
	select @DataBaseName = db_name()
	select @TableName = 'options'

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
			When @Type = 3 Then @sql + 	',d.OptionKey'
			Else  @sql + ',i.OptionKey'
			End
			select @sql = @sql + 	',''' + @UpdateDate + ''''
			select @sql = @sql + 	',''' + replace(@UserName, '''', '''''') + ''''
			select @sql = @sql + 	' from #ins i full outer join #del d'
			select @sql = @sql + 	@PKCols
						select @sql =
			Case
			When @Type = 1 Or @Type = 3 Then @sql + ' where ''' + @fieldname + ''' In (''OptionValue'',''Workstation'',''UserId'')'
			Else  @sql + ' where (i.' + @fieldname + ' <> d.' + @fieldname + '
						  or (i.' + @fieldname + ' is null and  d.' + @fieldname + ' is not null) 
						  or (i.' + @fieldname + ' is not null and  d.' + @fieldname + ' is null))' 
			End
			select @sql = 
			CASE
			When @Type = 3 Then @sql + ' And d.OptionKey Not In (Select ExcludedOptionKey From ExcludedOptionKeys)'
			Else  @sql +			   ' And i.OptionKey Not In (Select ExcludedOptionKey From ExcludedOptionKeys)'
			End
			exec (@sql)
		end
	end

End
GO

ALTER TABLE [dbo].[Options] ENABLE TRIGGER [tr_options]
GO
                ")
        End Sub

        Public Overrides Sub Down()
            ' Only the trigger is dropped; audit rows already written to docupro_auditing remain.
            Sql("Drop Trigger [tr_options]")
        End Sub

    End Class
End Namespace
