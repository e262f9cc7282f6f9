' Installs a SQL Server trigger on dbo.Parties that records inserts, updates and deletes as rows
' in AuditRecords of the docupro_auditing database, and does nothing when that database does not
' exist. Down drops the trigger. It uses the same column-mask and dynamic-SQL scheme as the
' Documents audit trigger. Parties rows, however, are labelled with the owning document's
' DocNumber, fetched through DocID, rather than with a column of their own. The metadata members
' identify the step to Entity Framework, and UpdateDescriptions reports it for release 2020.2.0.0.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.4.0")>
    Public NotInheritable Class AddPartiesAuditTrigger
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        ''' <summary>
        ''' Resource lookups use this class's type, and Target reads the serialized model stored
        ''' under the key Target.
        ''' </summary>
        Private ReadOnly Resources As New ResourceManager(GetType(AddPartiesAuditTrigger))
        Private Const RELEASE_VERSION As String = "2020.2.0.0"

        Public ReadOnly Property UpdateDescriptions As List(Of DocuProCommon.POCO.DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim descriptions As New List(Of DocuProCommon.POCO.DBUpdate)
                descriptions.Add(New DocuProCommon.POCO.DBUpdate("Added database trigger for Parties table auditing", RELEASE_VERSION))
                Return descriptions
            End Get
        End Property

        ''' <summary>
        ''' EF stores this Id in its migration history and orders migrations by it, so altering it
        ''' after deployment makes EF treat the step as pending.
        ''' </summary>
        Private ReadOnly Property IMigrationMetadataId As String Implements IMigrationMetadata.Id
            Get
                Return "202001271934128_2020_2_3_1"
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

        Public Overrides Sub Up()
            ' Type is 1 for insert, 2 for update and 3 for delete. A statement touching no rows
            ' also gets 3 but writes nothing, because the join is empty. The PrimaryKey value is
            ' built as '<Col=value>' for each key column, using coalesce(i.Col, d.Col) so deletes
            ' still have a key. For column position p, byte (p - 1) / 8 + 1 and mask 2^((p - 1) %
            ' 8) pick its flag in COLUMNS_UPDATED(); position 3 gives byte 1, mask 4. Inserts and
            ' deletes record only PartyName, one record per row. Updates record each flagged
            ' column whose value changed, including to or from NULL.
            Sql("
SET ANSI_NULLS ON
GO
SET QUOTED_IDENTIFIER ON
GO

CREATE trigger [dbo].[tr_parties] on [dbo].[Parties] for insert, update, delete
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
				select @sql = 		'insert [docupro_auditing].[dbo].AuditRecords (TypeId, DatabaseName, TableName, PrimaryKey, FieldName, OldValue, NewValue, IdentifyingField, UpdateDate, UserName)'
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
				exec (@sql)
				--print(@sql)
			end
		end
	End
	GO

ALTER TABLE [dbo].[Parties] ENABLE TRIGGER [tr_parties]
GO
")
        End Sub

        Public Overrides Sub Down()
            ' Only the trigger is dropped: audit rows already in docupro_auditing remain, and
            ' later writes to Parties are no longer recorded.
            Sql("Drop Trigger [tr_parties]")
        End Sub
    End Class
End Namespace
