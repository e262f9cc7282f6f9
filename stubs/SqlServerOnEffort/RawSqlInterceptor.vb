' Stand-in for SQL Server running the raw SQL the DALs send (Database.ExecuteSqlCommand / SqlQuery) on the in-memory
' store (Effort), which runs no SQL text: a host registers it in App.config entityFramework/interceptors. Data
' statements change the store's tables for real (RawSqlStatement, StoreTables); COL_LENGTH and the sys.columns look-up
' answer from the EF model's store columns, getdate() from the clock, the __MigrationHistory count from EF's history
' table; statements only a server has (BACKUP, DBCC reseed/reindex, triggers, constraint toggles) do nothing, and
' @@Version names the store.
Imports System.Data.Common
Imports System.Data.Entity.Core.Metadata.Edm
Imports System.Data.Entity.Infrastructure.Interception
Imports System.Data.Entity.Migrations.History
Imports System.Text.RegularExpressions
Imports Effort.Provider

''' <summary>
''' Answers the text commands of an Effort connection (<see cref="RawSqlCommand"/>, or Effort's own) before they run:
''' sets the interception result, so the command itself never executes (but EF's CREATE SCHEMA, which Effort runs).
''' </summary>
Public Class RawSqlInterceptor
    Implements IDbCommandInterceptor

#Region "Member Variables."

    Private Shared ReadOnly _serverOnly As New Regex("^\s*(BACKUP\s+DATABASE|DBCC\s|ALTER\s+TABLE\s|(ENABLE|DISABLE)\s+TRIGGER\s|DECLARE\s+@\w+.*DBCC\s+DBREINDEX)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    ''' <summary>EF's own CREATE SCHEMA of the history table, which Effort runs itself.</summary>
    Private Shared ReadOnly _effortSchema As New Regex("^\s*CREATE\s+SCHEMA\s*\(", RegexOptions.IgnoreCase)
    Private Shared ReadOnly _colLength As New Regex("^\s*SELECT\s+COL_LENGTH\s*\(\s*'([^']*)'\s*,\s*'([^']*)'\s*\)\s*;?\s*$", RegexOptions.IgnoreCase)
    Private Shared ReadOnly _sysColumns As New Regex("FROM\s+sys\.columns\s.*OBJECT_NAME\s*\(\s*c\.object_id\s*\)\s*=\s*@(\w+)\s+AND\s+c\.Name\s*=\s*@(\w+)\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    Private Shared ReadOnly _getDate As New Regex("^\s*SELECT\s+getdate\s*\(\s*\)\s*;?\s*$", RegexOptions.IgnoreCase)
    Private Shared ReadOnly _version As New Regex("^\s*SELECT\s+@@Version\s*;?\s*$", RegexOptions.IgnoreCase)
    Private Shared ReadOnly _migrations As New Regex("INFORMATION_SCHEMA\.TABLES.*'__MigrationHistory'.*SELECT\s+COUNT\s*\(\s*\[?MigrationId\]?\s*\)\s+FROM\s+\[?__MigrationHistory\]?", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

    ''' <summary>Bytes per character of SQL Server's character types (COL_LENGTH and sys.columns give bytes).</summary>
    Private Shared ReadOnly _sqlTypes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"string", "nvarchar"}, {"int32", "int"}, {"int64", "bigint"}, {"int16", "smallint"}, {"byte", "tinyint"},
        {"boolean", "bit"}, {"decimal", "decimal"}, {"double", "float"}, {"single", "real"}, {"datetime", "datetime"},
        {"datetimeoffset", "datetimeoffset"}, {"time", "time"}, {"guid", "uniqueidentifier"}, {"binary", "varbinary"}}

    Private Shared ReadOnly _fixedLengths As New Dictionary(Of String, Short)(StringComparer.OrdinalIgnoreCase) From {
        {"int", 4}, {"bigint", 8}, {"smallint", 2}, {"tinyint", 1}, {"bit", 1}, {"money", 8}, {"smallmoney", 4}, {"float", 8},
        {"real", 4}, {"datetime", 8}, {"smalldatetime", 4}, {"date", 3}, {"time", 5}, {"datetime2", 8}, {"datetimeoffset", 10},
        {"uniqueidentifier", 16}, {"decimal", 9}, {"numeric", 9}, {"text", 16}, {"ntext", 16}, {"image", 16}, {"xml", -1}}

#End Region

#Region "IDbCommandInterceptor"

    Public Sub NonQueryExecuting(command As DbCommand, interceptionContext As DbCommandInterceptionContext(Of Integer)) Implements IDbCommandInterceptor.NonQueryExecuting
        If Not _IsText(command) Then Return
        interceptionContext.Result = _Execute(command, interceptionContext)
    End Sub

    Public Sub ReaderExecuting(command As DbCommand, interceptionContext As DbCommandInterceptionContext(Of DbDataReader)) Implements IDbCommandInterceptor.ReaderExecuting
        If Not _IsText(command) Then Return
        interceptionContext.Result = _Query(command, interceptionContext).CreateDataReader()
    End Sub

    Public Sub ScalarExecuting(command As DbCommand, interceptionContext As DbCommandInterceptionContext(Of Object)) Implements IDbCommandInterceptor.ScalarExecuting
        If Not _IsText(command) Then Return
        Dim table = _Query(command, interceptionContext)
        interceptionContext.Result = If(table.Rows.Count = 0, Nothing, table.Rows(0)(0))
    End Sub

    Public Sub NonQueryExecuted(command As DbCommand, interceptionContext As DbCommandInterceptionContext(Of Integer)) Implements IDbCommandInterceptor.NonQueryExecuted
    End Sub

    Public Sub ReaderExecuted(command As DbCommand, interceptionContext As DbCommandInterceptionContext(Of DbDataReader)) Implements IDbCommandInterceptor.ReaderExecuted
    End Sub

    Public Sub ScalarExecuted(command As DbCommand, interceptionContext As DbCommandInterceptionContext(Of Object)) Implements IDbCommandInterceptor.ScalarExecuted
    End Sub

#End Region

    ''' <summary>Only SQL text on the in-memory store; EF's own commands (command trees) run as Effort runs them.</summary>
    Private Shared Function _IsText(command As DbCommand) As Boolean
        Return (TypeOf command Is RawSqlCommand OrElse TypeOf command Is EffortCommand) AndAlso Not _effortSchema.IsMatch(command.CommandText)
    End Function

    ''' <summary>A statement run for its effect: the rows it affected (-1 where SQL Server reports none).</summary>
    Private Shared Function _Execute(command As DbCommand, interceptionContext As DbInterceptionContext) As Integer
        If _serverOnly.IsMatch(command.CommandText) Then Return -1
        Dim statement = RawSqlStatement.Parse(command.CommandText)
        If statement Is Nothing Then Throw New NotSupportedException("The in-memory store does not run this statement: " & command.CommandText)
        Using tables = _Tables(command, interceptionContext)
            Return statement.Execute(New SqlRun With {.Tables = tables, .Parameters = _Parameters(command)})
        End Using
    End Function

    ''' <summary>A query's rows, as SQL Server gives them for the look-ups the DALs send.</summary>
    Private Shared Function _Query(command As DbCommand, interceptionContext As DbInterceptionContext) As DataTable
        Dim sql = command.CommandText
        Dim result As New DataTable
        Dim match = _colLength.Match(sql)
        If match.Success Then
            ' COL_LENGTH('schema.table', 'column'): the column's length in bytes, NULL for no such column.
            result.Columns.Add("Column1", GetType(Short))
            Using tables = _Tables(command, interceptionContext)
                Dim column = tables.Column(match.Groups(1).Value.Split("."c).Last().Trim("["c, "]"c), match.Groups(2).Value)
                result.Rows.Add(If(column Is Nothing, DBNull.Value, CObj(_Length(column))))
            End Using
            Return result
        End If
        match = _sysColumns.Match(sql)
        If match.Success Then
            ' sys.columns joined with sys.types: the column's type name and max_length (bytes, -1 for max) as text.
            result.Columns.Add("DataType", GetType(String))
            result.Columns.Add("MaxLength", GetType(String))
            Dim parameters = _Parameters(command)
            Using tables = _Tables(command, interceptionContext)
                Dim column = tables.Column(Convert.ToString(parameters(match.Groups(1).Value)), Convert.ToString(parameters(match.Groups(2).Value)))
                If column IsNot Nothing Then result.Rows.Add(_TypeName(column), _Length(column).ToString())
            End Using
            Return result
        End If
        If _getDate.IsMatch(sql) Then
            result.Columns.Add("Column1", GetType(DateTime))
            result.Rows.Add(DateTime.Now)
            Return result
        End If
        If _version.IsMatch(sql) Then
            result.Columns.Add("Column1", GetType(String))
            result.Rows.Add("In-memory store (Effort " & GetType(EffortConnection).Assembly.GetName().Version.ToString() & ") standing in for Microsoft SQL Server")
            Return result
        End If
        If _migrations.IsMatch(sql) Then
            ' The migrations EF has recorded in __MigrationHistory; 0 where the store has no such table.
            result.Columns.Add("Column1", GetType(Integer))
            result.Rows.Add(_MigrationCount(command))
            Return result
        End If
        Throw New NotSupportedException("The in-memory store does not run this query: " & sql)
    End Function

    Private Shared Function _MigrationCount(command As DbCommand) As Integer
        Using history As New HistoryContext(command.Connection, "dbo")
            Try
                Return history.History.Count()
            Catch ex As Exception When _IsMissingTable(ex)
                Return 0
            End Try
        End Using
    End Function

    Private Shared Function _IsMissingTable(ex As Exception) As Boolean
        While ex IsNot Nothing
            If ex.Message.Contains("__MigrationHistory") Then Return True
            ex = ex.InnerException
        End While
        Return False
    End Function

    ''' <summary>The store's tables as the sending context's model maps them, on the command's connection and transaction.</summary>
    Private Shared Function _Tables(command As DbCommand, interceptionContext As DbInterceptionContext) As StoreTables
        Dim context = interceptionContext.ObjectContexts.FirstOrDefault()
        If context Is Nothing Then Throw New NotSupportedException("Raw SQL on the in-memory store needs the context that sends it.")
        Return New StoreTables(context.MetadataWorkspace, command.Connection, command.Transaction)
    End Function

    ''' <summary>The command's parameters by name without "@" (EF names {0} p0).</summary>
    Private Shared Function _Parameters(command As DbCommand) As IDictionary(Of String, Object)
        Dim result As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        For Each parameter As DbParameter In command.Parameters
            result(parameter.ParameterName.TrimStart("@"c)) = If(TypeOf parameter.Value Is DBNull, Nothing, parameter.Value)
        Next
        Return result
    End Function

    ''' <summary>The SQL Server type name of a store column (the maps' own name, else SQL Server's default for the type).</summary>
    Private Shared Function _TypeName(column As EdmProperty) As String
        Dim name = column.TypeName
        Dim sqlName As String = Nothing
        If _sqlTypes.TryGetValue(name, sqlName) Then
            If sqlName = "nvarchar" AndAlso column.IsUnicode.HasValue AndAlso Not column.IsUnicode.Value Then sqlName = "varchar"
            Return sqlName
        End If
        Return name.Replace("(max)", "")
    End Function

    ''' <summary>A store column's length in bytes as SQL Server gives it: -1 for (max), two bytes a character for n-types.</summary>
    Private Shared Function _Length(column As EdmProperty) As Short
        Dim typeName = _TypeName(column)
        Dim fixedLength As Short
        If _fixedLengths.TryGetValue(typeName, fixedLength) Then Return fixedLength
        If column.TypeName.EndsWith("(max)", StringComparison.OrdinalIgnoreCase) OrElse column.IsMaxLength OrElse Not column.MaxLength.HasValue Then Return -1
        Return CShort(If(typeName.StartsWith("n", StringComparison.OrdinalIgnoreCase), 2, 1) * column.MaxLength.Value)
    End Function

End Class
