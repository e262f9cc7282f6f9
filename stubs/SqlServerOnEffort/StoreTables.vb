' Stand-in for SQL Server's tables under raw SQL: the rows of the in-memory store's tables, found through the
' EF model's table and column mapping, read and changed through EF on the command's connection and transaction.
Imports System.Data.Common
Imports System.Data.Entity
Imports System.Data.Entity.Core.EntityClient
Imports System.Data.Entity.Core.Mapping
Imports System.Data.Entity.Core.Metadata.Edm
Imports System.Data.Entity.Core.Objects

''' <summary>One row of a store table: its column values and the entity that holds them.</summary>
Friend Class StoreRow
    Public ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Public Entity As Object
End Class

''' <summary>
''' The store's tables as one statement sees them: each table's rows are loaded once (tracked by an
''' ObjectContext of the sender's model over the same connection and transaction), deletes and updates
''' are written by <see cref="Save"/>.
''' </summary>
Friend Class StoreTables
    Implements IDisposable

#Region "Member Variables."

    ''' <summary>A table's entity set and each mapped column's store column and entity property.</summary>
    Private Class TableMap
        Public EntitySet As EntitySet
        Public ClrType As Type
        Public ReadOnly Properties As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Columns As New Dictionary(Of String, EdmProperty)(StringComparer.OrdinalIgnoreCase)
    End Class

    Private ReadOnly _maps As New Dictionary(Of String, TableMap)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _rows As New Dictionary(Of String, List(Of StoreRow))(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _workspace As MetadataWorkspace
    Private ReadOnly _connection As DbConnection
    Private ReadOnly _transaction As DbTransaction
    Private _context As ObjectContext
    Private _dbContext As DbContext

#End Region

    Public Sub New(workspace As MetadataWorkspace, connection As DbConnection, transaction As DbTransaction)
        _workspace = workspace
        _connection = connection
        _transaction = transaction
        Dim objectItems = DirectCast(workspace.GetItemCollection(DataSpace.OSpace), ObjectItemCollection)
        For Each containerMapping In workspace.GetItems(Of EntityContainerMapping)(DataSpace.CSSpace)
            For Each setMapping In containerMapping.EntitySetMappings
                For Each typeMapping In setMapping.EntityTypeMappings
                    For Each fragment In typeMapping.Fragments
                        Dim tableName = If(fragment.StoreEntitySet.Table, fragment.StoreEntitySet.Name)
                        Dim map As TableMap = Nothing
                        If Not _maps.TryGetValue(tableName, map) Then
                            map = New TableMap With {
                                .EntitySet = setMapping.EntitySet,
                                .ClrType = objectItems.GetClrType(workspace.GetObjectSpaceType(setMapping.EntitySet.ElementType))}
                            _maps.Add(tableName, map)
                        End If
                        For Each propertyMapping In fragment.PropertyMappings.OfType(Of ScalarPropertyMapping)()
                            map.Properties(propertyMapping.Column.Name) = propertyMapping.Property.Name
                            map.Columns(propertyMapping.Column.Name) = propertyMapping.Column
                        Next
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>Whether the model maps the table (a table it lacks has no rows on the store).</summary>
    Public Function HasTable(table As String) As Boolean
        Return _maps.ContainsKey(table)
    End Function

    ''' <summary>The store column (type and length facets) of a mapped table, or Nothing.</summary>
    Public Function Column(table As String, columnName As String) As EdmProperty
        Dim map As TableMap = Nothing
        Dim result As EdmProperty = Nothing
        If _maps.TryGetValue(table, map) Then map.Columns.TryGetValue(columnName, result)
        Return result
    End Function

    ''' <summary>Whether the table has the column; any column of a table the model lacks.</summary>
    Public Function HasColumn(table As String, columnName As String) As Boolean
        Return Not _maps.ContainsKey(table) OrElse _maps(table).Columns.ContainsKey(columnName)
    End Function

    ''' <summary>The table's rows, loaded once per statement.</summary>
    Public Function Rows(table As String) As List(Of StoreRow)
        Dim result As List(Of StoreRow) = Nothing
        If _rows.TryGetValue(table, result) Then Return result
        result = New List(Of StoreRow)
        Dim map As TableMap = Nothing
        If _maps.TryGetValue(table, map) Then
            Dim context = _OpenContext()
            Dim setName = map.EntitySet.EntityContainer.Name & "." & map.EntitySet.Name
            Dim objectSet = GetType(ObjectContext).GetMethod("CreateObjectSet", {GetType(String)}).MakeGenericMethod(map.ClrType).Invoke(context, {setName})
            For Each item In DirectCast(objectSet, IEnumerable)
                Dim values = context.ObjectStateManager.GetObjectStateEntry(item).CurrentValues
                Dim row As New StoreRow With {.Entity = item}
                For Each pair In map.Properties
                    Dim ordinal = _Ordinal(values, pair.Value)
                    If ordinal >= 0 Then row.Values(pair.Key) = values.GetValue(ordinal)
                Next
                result.Add(row)
            Next
        End If
        _rows.Add(table, result)
        Return result
    End Function

    ''' <summary>Marks the row deleted.</summary>
    Public Sub Delete(table As String, row As StoreRow)
        _OpenContext().DeleteObject(row.Entity)
        _rows(table).Remove(row)
    End Sub

    ''' <summary>Sets a column of the row, converted to its property's type as SQL Server converts on assignment.</summary>
    Public Sub SetValue(table As String, row As StoreRow, columnName As String, value As Object)
        Dim values = _OpenContext().ObjectStateManager.GetObjectStateEntry(row.Entity).CurrentValues
        Dim ordinal = _Ordinal(values, _maps(table).Properties(columnName))
        Dim converted = SqlValues.ConvertTo(value, values.GetFieldType(ordinal))
        values.SetValue(ordinal, If(converted, DBNull.Value))
        row.Values(columnName) = converted
    End Sub

    ''' <summary>Writes the deletes and updates to the store.</summary>
    Public Sub Save()
        If _context IsNot Nothing Then _context.SaveChanges()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _dbContext IsNot Nothing Then _dbContext.Dispose()
    End Sub

    Private Shared Function _Ordinal(values As CurrentValueRecord, name As String) As Integer
        For i = 0 To values.FieldCount - 1
            If values.GetName(i) = name Then Return i
        Next
        Return -1
    End Function

    ''' <summary>An ObjectContext of the sender's model over the command's open connection, in its transaction.</summary>
    Private Function _OpenContext() As ObjectContext
        If _context Is Nothing Then
            Dim entityConnection As New EntityConnection(_workspace, _connection, False)
            _context = New ObjectContext(entityConnection)
            _dbContext = New DbContext(_context, True)
            If _transaction IsNot Nothing Then _dbContext.Database.UseTransaction(_transaction)
        End If
        Return _context
    End Function

End Class
