' Reads and purges audit records through a DocuproAuditingDataContext built from the stored
' connection string. Every method opens its own context in a Using block, so no context outlives a
' call, and every query is materialized with ToList before that context is disposed. Purging runs
' raw SQL inside an explicit transaction, while the response, range, report and dropdown methods
' build LINQ queries over AuditRecordEntities. The dropdown methods return distinct, sorted names
' taken from the same records the report query filters.
Imports DocuProCommon.Entities.DocuproAuditing
Imports DocuProCommon.Criteria
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports SoldaZa.Data
Imports MoreLinq

Namespace DAL
  Public Class AuditingDal
    ''' <summary>
    ''' Set once by a constructor and used by every method to open a new context.
    ''' </summary>
    Private ReadOnly _connectionString As String

    <ExcludeFromCodeCoverage>
    Public Sub New()
      ' The parameterless constructor takes the connection string from application settings.
      _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage>
    Public Sub New(connectionString As String)
      _connectionString = connectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseTransactions)>
    Public Sub DeleteAuditRecords(stopDate As Date, databaseName As String)
      Using context As New DocuproAuditingDataContext(_connectionString)
        Using dbContextTransaction = context.Database.BeginTransaction
          Try
            Try
              ' @p0 and @p1 bind by position to stopDate and databaseName. The strict less-than
              ' keeps records stamped exactly at stopDate, and the filter matches the one in
              ' GetAuditingResponse, so that method lists the rows this one would delete.
              Dim iQuery = "DELETE FROM AuditRecords WHERE UpdateDate < @p0 And DatabaseName = @p1"
              context.Database.ExecuteSqlCommand(iQuery, stopDate, databaseName)
              dbContextTransaction.Commit()
            Catch ex As Exception
              ' Rolls back so that no partial delete is committed, and the bare Throw rethrows the
              ' original exception with its stack trace.
              dbContextTransaction.Rollback()
              Throw
            End Try
          Finally
            dbContextTransaction.Dispose()
          End Try
        End Using
      End Using
    End Sub


    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseQueries)>
    Public Function GetAuditingResponse(stopDate As Date, databaseName As String) As DocuProCommon.POCO.AuditingResponse
      Using context As New DocuproAuditingDataContext(_connectionString)
        ' Same predicate as DeleteAuditRecords. ToList runs the query while the context is still
        ' open.
        Dim auditingResult = (From auditRecordEntity In context.AuditRecordEntities
                              Where auditRecordEntity.UpdateDate < stopDate And auditRecordEntity.DatabaseName = databaseName
                              Select auditRecordEntity).ToList
        Dim result As New DocuProCommon.POCO.AuditingResponse With {.AuditRecords = auditingResult}
        Return result
      End Using
    End Function


    ''' <summary>
    ''' Call to determine the actual start and end dates of audit data in a given
    ''' database based upon the recent purging of old audits.
    ''' </summary>
    Public Function GetAuditRecordRangeFromDatabase() As DocuProCommon.POCO.AuditResultsRange
      Dim result As New DocuProCommon.POCO.AuditResultsRange
      Using context As New DocuproAuditingDataContext(_connectionString)
        ' Any guards Min and Max, which cannot aggregate an empty sequence. On an empty table
        ' BeginDate and EndDate keep whatever values AuditResultsRange gives them on construction.
        If context.AuditRecordEntities.Any Then
          result.BeginDate = (From ae1 In context.AuditRecordEntities Select ae1.UpdateDate).Min
          result.EndDate = (From ae1 In context.AuditRecordEntities Select ae1.UpdateDate).Max
        End If
      End Using
      Return result
    End Function
    ''' <summary>
    ''' Call to get a list of Audit Records to use as part of a Report.
    ''' </summary>
    Public Function GetAuditRecordsFromDatabase(criteria As AuditResultsCriteria) As List(Of AuditRecordEntity)
      ' The three values are compared against TypeId when the criteria turn a change type off.
      Dim insertType As Integer = 1
      Dim updateType As Integer = 2
      Dim deleteType As Integer = 3
      Using context As New DocuproAuditingDataContext(_connectionString)
        ' Both bounds are inclusive. If EndDate carries a midnight time, records later on that day
        ' fall outside the range.
        Dim iquery = (From ae In context.AuditRecordEntities
                          Where ae.UpdateDate >= criteria.StartDate And ae.UpdateDate <= criteria.EndDate
                          Select ae)
        ' Each text filter is skipped when it is null, empty or whitespace. Each Where that is
        ' applied narrows the query further, so the filters combine as AND.
        If Not String.IsNullOrWhiteSpace(criteria.DatabaseName) Then
          iquery = iquery.Where(Function(result) result.DatabaseName = criteria.DatabaseName)
        End If
        If Not String.IsNullOrWhiteSpace(criteria.TableName) Then
          iquery = iquery.Where(Function(result) result.TableName = criteria.TableName)
        End If
        If Not String.IsNullOrWhiteSpace(criteria.UserName) Then
          iquery = iquery.Where(Function(result) result.UserName = criteria.UserName)
        End If
        If Not String.IsNullOrWhiteSpace(criteria.FieldName) Then
          iquery = iquery.Where(Function(result) result.FieldName = criteria.FieldName)
        End If
        ' FieldValue is matched only against NewValue, not against any earlier value.
        If Not String.IsNullOrWhiteSpace(criteria.FieldValue) Then
          iquery = iquery.Where(Function(result) result.NewValue = criteria.FieldValue)
        End If
        If Not String.IsNullOrWhiteSpace(criteria.IdentifyingFieldValue) Then
          iquery = iquery.Where(Function(result) result.IdentifyingField = criteria.IdentifyingFieldValue)
        End If
        ' A flag set to False removes that change type. With all three False, only records whose
        ' TypeId is not 1, 2 or 3 remain.
        If criteria.IncludeInserts = False Then
          iquery = iquery.Where(Function(result) result.TypeId <> insertType)
        End If
        If criteria.IncludeUpdates = False Then
          iquery = iquery.Where(Function(result) result.TypeId <> updateType)
        End If
        If criteria.IncludeDeletes = False Then
          iquery = iquery.Where(Function(result) result.TypeId <> deleteType)
        End If
        ' Runs the composed query inside the Using block, so the returned list does not depend on
        ' the context.
        Dim data = iquery.ToList
        Return data
      End Using
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseCalls)>
    Public Function GetDatabasesForDropdown() As List(Of DocuProCommon.POCO.Lookups.StringValueComboBoxItem)
      Using context = New DocuproAuditingDataContext(_connectionString)
        Dim iquery = (From ae In context.AuditRecordEntities Select ae)
        ' DistinctBy keeps one record per DatabaseName and Order By sorts them, so each name
        ' appears once in ascending order, with the name as both the display text and the value.
        Dim items = (From result In iquery.DistinctBy(Function(result) result.DatabaseName) Order By result.DatabaseName
                     Select New DocuProCommon.POCO.Lookups.StringValueComboBoxItem With {.DisplayText = result.DatabaseName, .Value = result.DatabaseName}).ToList
        Return items
      End Using
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseCalls)>
    Public Function GetFieldsForDropdown(databaseName As String) As List(Of DocuProCommon.POCO.Lookups.StringValueComboBoxItem)
      Using context = New DocuproAuditingDataContext(_connectionString)
        Dim iquery = (From ae In context.AuditRecordEntities
                      Where ae.DatabaseName = databaseName
                      Select ae)
        ' Same pattern as the database list, restricted to the given database and keyed on
        ' FieldName.
        Dim items = (From result In iquery.DistinctBy(Function(result) result.FieldName) Order By result.FieldName
                     Select New DocuProCommon.POCO.Lookups.StringValueComboBoxItem With {.DisplayText = result.FieldName, .Value = result.FieldName}).ToList
        Return items
      End Using
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseCalls)>
    Public Function GetTablesForDropdown(databaseName As String) As List(Of DocuProCommon.POCO.Lookups.StringValueComboBoxItem)
      Using context = New DocuproAuditingDataContext(_connectionString)
        Dim iquery = (From ae In context.AuditRecordEntities
                      Where ae.DatabaseName = databaseName
                      Select ae)
        ' Restricted to the given database and de-duplicated on TableName.
        Dim items = (From result In iquery.DistinctBy(Function(result) result.TableName) Order By result.TableName
                     Select New DocuProCommon.POCO.Lookups.StringValueComboBoxItem With {.DisplayText = result.TableName, .Value = result.TableName}).ToList
        Return items
      End Using
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseCalls)>
    Public Function GetUsersForDropdown(databaseName As String) As List(Of DocuProCommon.POCO.Lookups.StringValueComboBoxItem)
      Using context = New DocuproAuditingDataContext(_connectionString)
        Dim iquery = (From ae In context.AuditRecordEntities
                    Where ae.DatabaseName = databaseName
                    Select ae)
        ' Restricted to the given database and de-duplicated on UserName.
        Dim items = (From result In iquery.DistinctBy(Function(result) result.UserName) Order By result.UserName
                   Select New DocuProCommon.POCO.Lookups.StringValueComboBoxItem With {.DisplayText = result.UserName, .Value = result.UserName}).ToList
        Return items
      End Using
    End Function
  End Class
End Namespace
