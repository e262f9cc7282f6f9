' Stand-in for SQL Server's execution of the data statements the DALs send as text: TRUNCATE TABLE, DELETE and
' UPDATE with WHERE conditions (comparisons, AND/OR/NOT, IN and scalar subqueries, correlated EXISTS, IS NULL) and
' the ROW_NUMBER() OVER (PARTITION BY ... ORDER BY ...) common table expression updated in place. Not T-SQL at large.
Imports System.Globalization
Imports System.Text

#Region "Tokens"

Friend Enum SqlTokenKind
    Word
    Name
    Text
    Number
    Parameter
    Symbol
    [End]
End Enum

''' <summary>A token of a statement: a word, a [name], a 'text', a number, an @parameter or a symbol.</summary>
Friend Class SqlToken
    Public Kind As SqlTokenKind
    Public Text As String

    Public Function IsWord(word As String) As Boolean
        Return Kind = SqlTokenKind.Word AndAlso String.Equals(Text, word, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function IsSymbol(symbol As String) As Boolean
        Return Kind = SqlTokenKind.Symbol AndAlso Text = symbol
    End Function
End Class

#End Region

#Region "Expressions and conditions"

''' <summary>What an expression sees: a row of a table (by name and alias) inside the rows of the outer queries.</summary>
Friend Class SqlScope
    Public Table As String
    Public [Alias] As String
    Public Row As StoreRow
    Public Parent As SqlScope
End Class

''' <summary>One run of a statement: the store's tables and the parameters by name (without "@").</summary>
Friend Class SqlRun
    Public Tables As StoreTables
    Public Parameters As IDictionary(Of String, Object)
End Class

Friend MustInherit Class SqlExpr
    Public MustOverride Function Eval(run As SqlRun, scope As SqlScope) As Object
End Class

Friend Class ConstantExpr
    Inherits SqlExpr
    Public Value As Object

    Public Overrides Function Eval(run As SqlRun, scope As SqlScope) As Object
        Return Value
    End Function
End Class

Friend Class ParameterExpr
    Inherits SqlExpr
    Public Name As String

    Public Overrides Function Eval(run As SqlRun, scope As SqlScope) As Object
        Dim value As Object = Nothing
        ' A parameter that the statement names but the run lacks fails only when this expression
        ' is evaluated, so a statement that reaches no row never reports it. SQL Server rejects an
        ' undeclared variable when the batch compiles.
        If Not run.Parameters.TryGetValue(Name, value) Then Throw New InvalidOperationException($"Must declare the scalar variable ""@{Name}"".")
        Return value
    End Function
End Class

Friend Class ColumnExpr
    Inherits SqlExpr
    Public Qualifier As String
    Public Name As String

    Public Overrides Function Eval(run As SqlRun, scope As SqlScope) As Object
        Dim current = scope
        While current IsNot Nothing
            If (Qualifier Is Nothing OrElse String.Equals(Qualifier, current.Table, StringComparison.OrdinalIgnoreCase) OrElse
                String.Equals(Qualifier, current.Alias, StringComparison.OrdinalIgnoreCase)) AndAlso run.Tables.HasColumn(current.Table, Name) Then
                Dim value As Object = Nothing
                current.Row.Values.TryGetValue(Name, value)
                Return value
            End If
            current = current.Parent
        End While
        ' A wrong column name fails only when some row evaluates it. On an empty table, or behind
        ' an AND or OR that has already decided, it goes unreported, where SQL Server rejects it
        ' at compile time.
        Throw New InvalidOperationException($"Invalid column name '{Name}'.")
    End Function
End Class

Friend Class ScalarSubqueryExpr
    Inherits SqlExpr
    Public Query As SelectQuery

    Public Overrides Function Eval(run As SqlRun, scope As SqlScope) As Object
        Dim values = Query.Values(run, scope).Take(2).ToList()
        If values.Count > 1 Then Throw New InvalidOperationException("Subquery returned more than 1 value. This is not permitted when the subquery follows =, !=, <, <= , >, >= or when the subquery is used as an expression.")
        Return values.FirstOrDefault()
    End Function
End Class

''' <summary>ROW_NUMBER() OVER (PARTITION BY ... ORDER BY ...): numbered by the common table expression that holds it.</summary>
Friend Class RowNumberExpr
    Inherits SqlExpr
    Public ReadOnly PartitionBy As New List(Of SqlExpr)
    Public ReadOnly OrderBy As New List(Of KeyValuePair(Of SqlExpr, Boolean))

    Public Overrides Function Eval(run As SqlRun, scope As SqlScope) As Object
        Throw New NotSupportedException("ROW_NUMBER() is numbered only in a common table expression.")
    End Function
End Class

Friend MustInherit Class SqlCondition
    ''' <summary>True, False, or Nothing for unknown (a comparison with NULL).</summary>
    Public MustOverride Function Test(run As SqlRun, scope As SqlScope) As Boolean?
End Class

Friend Class CompareCondition
    Inherits SqlCondition
    Public Left As SqlExpr
    Public [Operator] As String
    Public Right As SqlExpr

    Public Overrides Function Test(run As SqlRun, scope As SqlScope) As Boolean?
        Dim order = SqlValues.Compare(Left.Eval(run, scope), Right.Eval(run, scope))
        If Not order.HasValue Then Return Nothing
        Select Case [Operator]
            Case "=" : Return order.Value = 0
            Case "<>", "!=" : Return order.Value <> 0
            Case "<" : Return order.Value < 0
            Case "<=" : Return order.Value <= 0
            Case ">" : Return order.Value > 0
            Case ">=" : Return order.Value >= 0
        End Select
        Throw New NotSupportedException([Operator])
    End Function
End Class

Friend Class AndCondition
    Inherits SqlCondition
    Public Left, Right As SqlCondition

    Public Overrides Function Test(run As SqlRun, scope As SqlScope) As Boolean?
        Dim l = Left.Test(run, scope)
        If l.HasValue AndAlso Not l.Value Then Return False
        Dim r = Right.Test(run, scope)
        If r.HasValue AndAlso Not r.Value Then Return False
        If l.HasValue AndAlso r.HasValue Then Return True
        Return Nothing
    End Function
End Class

Friend Class OrCondition
    Inherits SqlCondition
    Public Left, Right As SqlCondition

    Public Overrides Function Test(run As SqlRun, scope As SqlScope) As Boolean?
        Dim l = Left.Test(run, scope)
        If l.HasValue AndAlso l.Value Then Return True
        Dim r = Right.Test(run, scope)
        If r.HasValue AndAlso r.Value Then Return True
        If l.HasValue AndAlso r.HasValue Then Return False
        Return Nothing
    End Function
End Class

Friend Class NotCondition
    Inherits SqlCondition
    Public Operand As SqlCondition

    Public Overrides Function Test(run As SqlRun, scope As SqlScope) As Boolean?
        Dim value = Operand.Test(run, scope)
        If Not value.HasValue Then Return Nothing
        Return Not value.Value
    End Function
End Class

Friend Class ExistsCondition
    Inherits SqlCondition
    Public Query As SelectQuery

    Public Overrides Function Test(run As SqlRun, scope As SqlScope) As Boolean?
        Return Query.Scopes(run, scope).Any()
    End Function
End Class

Friend Class InCondition
    Inherits SqlCondition
    Public Left As SqlExpr
    Public Query As SelectQuery
    Public ReadOnly List As New List(Of SqlExpr)

    Public Overrides Function Test(run As SqlRun, scope As SqlScope) As Boolean?
        Dim value = Left.Eval(run, scope)
        Dim candidates = If(Query IsNot Nothing, Query.Values(run, scope), List.Select(Function(e) e.Eval(run, scope)))
        Dim unknown = False
        For Each candidate In candidates
            Dim order = SqlValues.Compare(value, candidate)
            If Not order.HasValue Then
                unknown = True
            ElseIf order.Value = 0 Then
                Return True
            End If
        Next
        If unknown Then Return Nothing
        Return False
    End Function
End Class

Friend Class IsNullCondition
    Inherits SqlCondition
    Public Operand As SqlExpr

    Public Overrides Function Test(run As SqlRun, scope As SqlScope) As Boolean?
        Return SqlValues.IsNull(Operand.Eval(run, scope))
    End Function
End Class

''' <summary>SELECT items FROM table [alias] [WHERE condition].</summary>
Friend Class SelectQuery
    Public ReadOnly Items As New List(Of KeyValuePair(Of SqlExpr, String))
    Public Table As String
    Public [Alias] As String
    Public Where As SqlCondition

    ''' <summary>The scopes of the rows the WHERE keeps, inside the outer scope.</summary>
    Public Function Scopes(run As SqlRun, outer As SqlScope) As IEnumerable(Of SqlScope)
        Return run.Tables.Rows(Table).ToList().
            Select(Function(row) New SqlScope With {.Table = Table, .Alias = [Alias], .Row = row, .Parent = outer}).
            Where(Function(scope) Where Is Nothing OrElse Where.Test(run, scope).GetValueOrDefault())
    End Function

    ''' <summary>The first item's value on each row the WHERE keeps.</summary>
    Public Function Values(run As SqlRun, outer As SqlScope) As IEnumerable(Of Object)
        Return Scopes(run, outer).Select(Function(scope) Items(0).Key.Eval(run, scope))
    End Function
End Class

#End Region

#Region "Statements"

''' <summary>A data statement of the shapes the DALs send; Execute returns the rows affected as SQL Server counts them.</summary>
Friend MustInherit Class RawSqlStatement

    Public MustOverride Function Execute(run As SqlRun) As Integer

    ''' <summary>Reads a statement; Nothing when it is none of the data statement shapes.</summary>
    Public Shared Function Parse(sql As String) As RawSqlStatement
        Return New SqlParser(sql).ParseStatement()
    End Function

End Class

''' <summary>TRUNCATE TABLE t: every row goes; SQL Server reports no row count (-1).</summary>
Friend Class TruncateStatement
    Inherits RawSqlStatement
    Public Table As String

    Public Overrides Function Execute(run As SqlRun) As Integer
        For Each row In run.Tables.Rows(Table).ToList()
            run.Tables.Delete(Table, row)
        Next
        run.Tables.Save()
        Return -1
    End Function
End Class

''' <summary>DELETE [FROM] t [WHERE condition].</summary>
Friend Class DeleteStatement
    Inherits RawSqlStatement
    Public Table As String
    Public Where As SqlCondition

    Public Overrides Function Execute(run As SqlRun) As Integer
        Dim query As New SelectQuery With {.Table = Table, .Where = Where}
        Dim rows = query.Scopes(run, Nothing).Select(Function(scope) scope.Row).ToList()
        For Each row In rows
            run.Tables.Delete(Table, row)
        Next
        run.Tables.Save()
        Return rows.Count
    End Function
End Class

''' <summary>UPDATE t SET column = value, ... [WHERE condition]; each value is worked out from the row as it was.</summary>
Friend Class UpdateStatement
    Inherits RawSqlStatement
    Public Table As String
    Public ReadOnly Assignments As New List(Of KeyValuePair(Of String, SqlExpr))
    Public Where As SqlCondition

    Public Overrides Function Execute(run As SqlRun) As Integer
        Dim query As New SelectQuery With {.Table = Table, .Where = Where}
        Dim scopes = query.Scopes(run, Nothing).ToList()
        For Each scope In scopes
            Dim values = Assignments.Select(Function(a) a.Value.Eval(run, scope)).ToList()
            For i = 0 To Assignments.Count - 1
                ' Assigned column names are checked only for rows the WHERE keeps, so a bad SET
                ' column in a statement that matches no row succeeds here. SQL Server rejects it
                ' when compiling.
                _CheckColumn(run, Table, Assignments(i).Key)
                run.Tables.SetValue(Table, scope.Row, Assignments(i).Key, values(i))
            Next
        Next
        run.Tables.Save()
        Return scopes.Count
    End Function

    Friend Shared Sub _CheckColumn(run As SqlRun, table As String, column As String)
        If Not run.Tables.HasColumn(table, column) Then Throw New InvalidOperationException($"Invalid column name '{column}'.")
    End Sub
End Class

''' <summary>
''' WITH cte AS (SELECT columns, ROW_NUMBER() OVER (...) AS alias FROM t WHERE ...) UPDATE cte SET column = alias:
''' each row of t the query keeps gets its number within its partition, in the order given.
''' </summary>
Friend Class CteUpdateStatement
    Inherits RawSqlStatement
    Public Name As String
    Public Query As SelectQuery
    Public ReadOnly Assignments As New List(Of KeyValuePair(Of String, SqlExpr))

    Public Overrides Function Execute(run As SqlRun) As Integer
        Dim scopes = Query.Scopes(run, Nothing).ToList()
        ' Each row's values under the query's column names (an item's alias or its column's name).
        Dim rows = scopes.Select(Function(scope) Query.Items.Where(Function(i) Not TypeOf i.Key Is RowNumberExpr).
            ToDictionary(Function(i) _ItemName(i), Function(i) i.Key.Eval(run, scope), StringComparer.OrdinalIgnoreCase)).ToList()
        For Each item In Query.Items.Where(Function(i) TypeOf i.Key Is RowNumberExpr)
            Dim rowNumber = DirectCast(item.Key, RowNumberExpr)
            Dim partitions = Enumerable.Range(0, scopes.Count).GroupBy(Function(i) _Key(rowNumber.PartitionBy.Select(Function(e) e.Eval(run, scopes(i)))))
            For Each rowGroup In partitions
                Dim ordered = rowGroup.ToList()
                ordered.Sort(Function(a, b) _Order(run, rowNumber, scopes(a), scopes(b), a, b))
                For n = 0 To ordered.Count - 1
                    rows(ordered(n))(item.Value) = CLng(n + 1)
                Next
            Next
        Next
        For r = 0 To scopes.Count - 1
            For Each assignment In Assignments
                Dim source = DirectCast(assignment.Value, ColumnExpr).Name
                Dim target = Query.Items.Select(Function(i) i.Key).OfType(Of ColumnExpr)().FirstOrDefault(Function(c) String.Equals(c.Name, assignment.Key, StringComparison.OrdinalIgnoreCase))
                If target Is Nothing OrElse Not rows(r).ContainsKey(source) Then Throw New InvalidOperationException($"Invalid column name '{If(target Is Nothing, assignment.Key, source)}'.")
                UpdateStatement._CheckColumn(run, Query.Table, target.Name)
                run.Tables.SetValue(Query.Table, scopes(r).Row, target.Name, rows(r)(source))
            Next
        Next
        run.Tables.Save()
        Return scopes.Count
    End Function

    Private Shared Function _ItemName(item As KeyValuePair(Of SqlExpr, String)) As String
        If item.Value IsNot Nothing Then Return item.Value
        Return DirectCast(item.Key, ColumnExpr).Name
    End Function

    ''' <summary>A partition key under SQL Server's equality (numbers by value, text without case or trailing spaces).</summary>
    Private Shared Function _Key(values As IEnumerable(Of Object)) As String
        Dim key As New StringBuilder
        For Each value In values
            If SqlValues.IsNull(value) Then
                key.Append(ChrW(0))
            ElseIf TypeOf value Is String Then
                key.Append("s").Append(DirectCast(value, String).TrimEnd(" "c).ToUpperInvariant())
            Else
                key.Append("v").Append(Convert.ToString(If(TypeOf value Is Boolean OrElse TypeOf value Is DateTime, value, Convert.ToDecimal(value, CultureInfo.InvariantCulture)), CultureInfo.InvariantCulture))
            End If
            key.Append(ChrW(1))
        Next
        Return key.ToString()
    End Function

    ''' <summary>The ORDER BY of ROW_NUMBER (NULL first, as SQL Server sorts); ties keep the rows' order.</summary>
    Private Shared Function _Order(run As SqlRun, rowNumber As RowNumberExpr, a As SqlScope, b As SqlScope, indexA As Integer, indexB As Integer) As Integer
        For Each key In rowNumber.OrderBy
            Dim x = key.Key.Eval(run, a)
            Dim y = key.Key.Eval(run, b)
            Dim order = If(SqlValues.IsNull(x), If(SqlValues.IsNull(y), 0, -1), If(SqlValues.IsNull(y), 1, SqlValues.Compare(x, y).Value))
            If order <> 0 Then Return If(key.Value, -order, order)
        Next
        ' Rows tied on every ORDER BY key are numbered in scope order, so repeated runs give the
        ' same numbers. SQL Server makes no such promise for ties under ROW_NUMBER.
        Return indexA.CompareTo(indexB)
    End Function
End Class

#End Region

#Region "Parser"

''' <summary>Reads the statement shapes above from T-SQL text.</summary>
Friend Class SqlParser

    Private Shared ReadOnly _reserved As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "WHERE", "AND", "OR", "NOT", "ON", "SET", "UPDATE", "DELETE", "SELECT", "FROM", "AS", "IN", "IS", "EXISTS", "ORDER", "GROUP"}

    Private ReadOnly _tokens As New List(Of SqlToken)
    Private _position As Integer

    Public Sub New(sql As String)
        Dim i = 0
        While i < sql.Length
            Dim c = sql(i)
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "["c Then
                Dim name As New StringBuilder
                i += 1
                While i < sql.Length AndAlso Not (sql(i) = "]"c AndAlso Not (i + 1 < sql.Length AndAlso sql(i + 1) = "]"c))
                    If sql(i) = "]"c Then i += 1
                    name.Append(sql(i))
                    i += 1
                End While
                i += 1
                _tokens.Add(New SqlToken With {.Kind = SqlTokenKind.Name, .Text = name.ToString()})
            ElseIf c = "'"c Then
                Dim text As New StringBuilder
                i += 1
                ' An unclosed 'text' runs to the end of the statement, as does an unclosed [name]
                ' above, where SQL Server reports an unclosed quotation mark.
                While i < sql.Length AndAlso Not (sql(i) = "'"c AndAlso Not (i + 1 < sql.Length AndAlso sql(i + 1) = "'"c))
                    If sql(i) = "'"c Then i += 1
                    text.Append(sql(i))
                    i += 1
                End While
                i += 1
                _tokens.Add(New SqlToken With {.Kind = SqlTokenKind.Text, .Text = text.ToString()})
            ElseIf Char.IsDigit(c) Then
                Dim start = i
                While i < sql.Length AndAlso (Char.IsDigit(sql(i)) OrElse sql(i) = "."c)
                    i += 1
                End While
                _tokens.Add(New SqlToken With {.Kind = SqlTokenKind.Number, .Text = sql.Substring(start, i - start)})
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "#"c Then
                Dim start = i
                i += 1
                While i < sql.Length AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse sql(i) = "_"c OrElse sql(i) = "@"c OrElse sql(i) = "#"c OrElse sql(i) = "$"c)
                    i += 1
                End While
                Dim word = sql.Substring(start, i - start)
                If word.StartsWith("@") AndAlso Not word.StartsWith("@@") Then
                    _tokens.Add(New SqlToken With {.Kind = SqlTokenKind.Parameter, .Text = word.Substring(1)})
                Else
                    _tokens.Add(New SqlToken With {.Kind = SqlTokenKind.Word, .Text = word})
                End If
            Else
                Dim two = If(i + 1 < sql.Length, sql.Substring(i, 2), "")
                If two = "<=" OrElse two = ">=" OrElse two = "<>" OrElse two = "!=" Then
                    _tokens.Add(New SqlToken With {.Kind = SqlTokenKind.Symbol, .Text = two})
                    i += 2
                Else
                    _tokens.Add(New SqlToken With {.Kind = SqlTokenKind.Symbol, .Text = c.ToString()})
                    i += 1
                End If
            End If
        End While
        _tokens.Add(New SqlToken With {.Kind = SqlTokenKind.End, .Text = ""})
    End Sub

    ''' <summary>A data statement, or Nothing when the text starts with none of TRUNCATE, DELETE, UPDATE, WITH.</summary>
    Public Function ParseStatement() As RawSqlStatement
        Dim result As RawSqlStatement
        If _Accept("TRUNCATE") Then
            _Expect("TABLE")
            result = New TruncateStatement With {.Table = _Name()}
        ElseIf _Accept("DELETE") Then
            _Accept("FROM")
            Dim statement As New DeleteStatement With {.Table = _Name()}
            If _Accept("WHERE") Then statement.Where = _Or()
            result = statement
        ElseIf _Accept("UPDATE") Then
            Dim statement As New UpdateStatement With {.Table = _Name()}
            _Assignments(statement.Assignments)
            If _Accept("WHERE") Then statement.Where = _Or()
            result = statement
        ElseIf _Accept("WITH") Then
            Dim statement As New CteUpdateStatement With {.Name = _Name()}
            _Expect("AS")
            _ExpectSymbol("(")
            statement.Query = _Select()
            _ExpectSymbol(")")
            _Expect("UPDATE")
            If Not String.Equals(_Name(), statement.Name, StringComparison.OrdinalIgnoreCase) Then Throw _Unsupported()
            _Assignments(statement.Assignments)
            result = statement
        Else
            Return Nothing
        End If
        While _Peek().IsSymbol(";")
            _position += 1
        End While
        If _Peek().Kind <> SqlTokenKind.End Then Throw _Unsupported()
        Return result
    End Function

    Private Sub _Assignments(assignments As List(Of KeyValuePair(Of String, SqlExpr)))
        _Expect("SET")
        Do
            Dim column = _Name()
            _ExpectSymbol("=")
            assignments.Add(New KeyValuePair(Of String, SqlExpr)(column, _Expression()))
        Loop While _AcceptSymbol(",")
    End Sub

    Private Function _Select() As SelectQuery
        _Expect("SELECT")
        Dim query As New SelectQuery
        Do
            Dim item = _Expression()
            Dim [alias] As String = Nothing
            If _Accept("AS") Then [alias] = _Name()
            query.Items.Add(New KeyValuePair(Of SqlExpr, String)(item, [alias]))
        Loop While _AcceptSymbol(",")
        _Expect("FROM")
        query.Table = _Name()
        If (_Peek().Kind = SqlTokenKind.Word AndAlso Not _reserved.Contains(_Peek().Text)) OrElse _Peek().Kind = SqlTokenKind.Name Then query.Alias = _Next().Text
        If _Accept("WHERE") Then query.Where = _Or()
        Return query
    End Function

    Private Function _Or() As SqlCondition
        Dim result = _And()
        While _Accept("OR")
            result = New OrCondition With {.Left = result, .Right = _And()}
        End While
        Return result
    End Function

    Private Function _And() As SqlCondition
        Dim result = _Not()
        While _Accept("AND")
            result = New AndCondition With {.Left = result, .Right = _Not()}
        End While
        Return result
    End Function

    Private Function _Not() As SqlCondition
        If _Accept("NOT") Then Return New NotCondition With {.Operand = _Not()}
        If _Accept("EXISTS") Then
            _ExpectSymbol("(")
            Dim query = _Select()
            _ExpectSymbol(")")
            Return New ExistsCondition With {.Query = query}
        End If
        If _Peek().IsSymbol("(") AndAlso Not _tokens(_position + 1).IsWord("SELECT") Then
            _position += 1
            Dim inner = _Or()
            _ExpectSymbol(")")
            Return inner
        End If
        Dim left = _Expression()
        If _Accept("IS") Then
            Dim negated = _Accept("NOT")
            _Expect("NULL")
            Dim isNull As SqlCondition = New IsNullCondition With {.Operand = left}
            Return If(negated, New NotCondition With {.Operand = isNull}, isNull)
        End If
        Dim notIn = _Accept("NOT")
        If notIn OrElse _Accept("IN") Then
            If notIn Then _Expect("IN")
            Dim condition As New InCondition With {.Left = left}
            _ExpectSymbol("(")
            If _Peek().IsWord("SELECT") Then
                condition.Query = _Select()
            Else
                Do
                    condition.List.Add(_Expression())
                Loop While _AcceptSymbol(",")
            End If
            _ExpectSymbol(")")
            Return If(notIn, New NotCondition With {.Operand = condition}, DirectCast(condition, SqlCondition))
        End If
        Dim op = _Next()
        If op.Kind <> SqlTokenKind.Symbol OrElse Not {"=", "<>", "!=", "<", "<=", ">", ">="}.Contains(op.Text) Then Throw _Unsupported()
        Return New CompareCondition With {.Left = left, .Operator = op.Text, .Right = _Expression()}
    End Function

    Private Function _Expression() As SqlExpr
        Dim token = _Next()
        Select Case token.Kind
            Case SqlTokenKind.Parameter
                Return New ParameterExpr With {.Name = token.Text}
            Case SqlTokenKind.Number
                ' A whole number becomes a Long, and a number with a point or a leading minus
                ' becomes a Decimal, so -5 is Decimal here while SQL Server types both 5 and -5 as
                ' int.
                If token.Text.Contains(".") Then Return New ConstantExpr With {.Value = Decimal.Parse(token.Text, CultureInfo.InvariantCulture)}
                Return New ConstantExpr With {.Value = Long.Parse(token.Text, CultureInfo.InvariantCulture)}
            Case SqlTokenKind.Text
                Return New ConstantExpr With {.Value = token.Text}
            Case SqlTokenKind.Symbol
                If token.Text = "(" AndAlso _Peek().IsWord("SELECT") Then
                    Dim query = _Select()
                    _ExpectSymbol(")")
                    Return New ScalarSubqueryExpr With {.Query = query}
                End If
                If token.Text = "-" AndAlso _Peek().Kind = SqlTokenKind.Number Then
                    Return New ConstantExpr With {.Value = -Decimal.Parse(_Next().Text, CultureInfo.InvariantCulture)}
                End If
            Case SqlTokenKind.Word, SqlTokenKind.Name
                If token.IsWord("NULL") Then Return New ConstantExpr With {.Value = Nothing}
                If token.IsWord("ROW_NUMBER") Then Return _RowNumber()
                _position -= 1
                Dim parts = _Parts()
                Return New ColumnExpr With {.Name = parts.Last(), .Qualifier = If(parts.Count > 1, parts(parts.Count - 2), Nothing)}
        End Select
        Throw _Unsupported()
    End Function

    Private Function _RowNumber() As SqlExpr
        Dim result As New RowNumberExpr
        _ExpectSymbol("(")
        _ExpectSymbol(")")
        _Expect("OVER")
        _ExpectSymbol("(")
        If _Accept("PARTITION") Then
            _Expect("BY")
            Do
                result.PartitionBy.Add(_Expression())
            Loop While _AcceptSymbol(",")
        End If
        _Expect("ORDER")
        _Expect("BY")
        Do
            Dim key = _Expression()
            Dim descending = _Accept("DESC")
            If Not descending Then _Accept("ASC")
            result.OrderBy.Add(New KeyValuePair(Of SqlExpr, Boolean)(key, descending))
        Loop While _AcceptSymbol(",")
        _ExpectSymbol(")")
        Return result
    End Function

    ''' <summary>A table or column name: the last part of a dotted name ([dbo].[Documents] is Documents).</summary>
    Private Function _Name() As String
        ' Only the last part of a dotted name counts, so any schema or database prefix is ignored
        ' and two tables that share a last name are the same here, where SQL Server resolves each
        ' prefix.
        Return _Parts().Last()
    End Function

    Private Function _Parts() As List(Of String)
        Dim parts As New List(Of String)
        Do
            Dim token = _Next()
            If token.Kind <> SqlTokenKind.Word AndAlso token.Kind <> SqlTokenKind.Name Then Throw _Unsupported()
            parts.Add(token.Text)
        Loop While _AcceptSymbol(".")
        Return parts
    End Function

    Private Function _Peek() As SqlToken
        Return _tokens(_position)
    End Function

    Private Function _Next() As SqlToken
        Dim token = _tokens(_position)
        If token.Kind <> SqlTokenKind.End Then _position += 1
        Return token
    End Function

    Private Function _Accept(word As String) As Boolean
        If Not _Peek().IsWord(word) Then Return False
        _position += 1
        Return True
    End Function

    Private Function _AcceptSymbol(symbol As String) As Boolean
        If Not _Peek().IsSymbol(symbol) Then Return False
        _position += 1
        Return True
    End Function

    Private Sub _Expect(word As String)
        If Not _Accept(word) Then Throw _Unsupported()
    End Sub

    Private Sub _ExpectSymbol(symbol As String)
        If Not _AcceptSymbol(symbol) Then Throw _Unsupported()
    End Sub

    Private Function _Unsupported() As Exception
        Dim near = _tokens(Math.Max(0, Math.Min(_position, _tokens.Count - 1)))
        Return New NotSupportedException($"Incorrect syntax near '{near.Text}' (the in-memory store runs only the statement shapes the DALs send).")
    End Function

End Class

#End Region
