' Reads instrument data through a DocuProDataContext opened on _connectionString inside each
' method and disposed before the method returns. GetInstrumentsForSelection builds one query,
' narrows it step by step from the criteria, and only then runs it, turning distinct instruments
' into combo box items. The other methods return the instrument count, a single entity with
' optional related collections, an id looked up by name, or a name looked up by code.
Imports DocuPro.Common
Imports DocuProCommon.Entities
Imports DocuProCommon.Criteria
Imports SoldaZa.Data
Imports SoldaZa.DAL
Imports MoreLinq
Imports System.Data.Entity
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO.Lookups

Namespace DAL
    Partial Public Class InstrumentDal

        Public Function GetInstrumentsForSelection(criteria As InstrumentCriteria) As List(Of StandardComboBoxItem)
            Dim instrumentsForSelection As List(Of StandardComboBoxItem)

            Using context As New DocuProDataContext(_connectionString)
                ' Nothing runs against the database here; the filters below keep adding to this
                ' ordered query until the DistinctBy step forces it to execute.
                Dim queryResult = (From instrumentEntity In context.InstrumentEntities
                                      Order By instrumentEntity.Name
                                      Select New With {
                                          .BookType = instrumentEntity.BookTypeId,
                                          .DisplayText = instrumentEntity.Name,
                                          .IsDocumentType = (instrumentEntity.IsDocumentType.HasValue AndAlso instrumentEntity.IsDocumentType.Value),
                                          .InstrumentID = instrumentEntity.InstrumentId,
                                          .Value = instrumentEntity.InstrumentId
                                      })
                ' The filters stack, each one narrowing the previous result; if both
                ' OnlyNonDocumentItems and OnlyDocumentItems are set, no row can pass and the list
                ' comes back empty.
                If criteria.DepartmentFilters.Any() Then
                    Dim instrumentIdsForDepartments = GetInstrumentIdsForDepartments(criteria.DepartmentFilters)
                    queryResult = queryResult.Where(Function(mainResult) instrumentIdsForDepartments.Contains(mainResult.InstrumentID))
                End If
                If criteria.OnlyNonDocumentItems Then
                    queryResult = queryResult.Where(Function(result) Not result.IsDocumentType)
                End If
                If criteria.OnlyDocumentItems Then
                    queryResult = queryResult.Where(Function(result) result.IsDocumentType)
                End If
                ' Instruments with no book type are dropped whenever a book type filter is given.
                If criteria.BookTypeFilter.HasValue Then
                    queryResult = From result In queryResult
                                  Where result.BookType.HasValue AndAlso
                                            result.BookType.Value = criteria.BookTypeFilter.Value
                End If
                If criteria.InstrumentGroupFilter.HasValue Then
                    ' The join yields one row per matching group membership row, and the results
                    ' are sorted by display text again.
                    queryResult = From result In queryResult
                                    Join instrumentGroupInstrumentEntity As InstrumentGroupInstrumentEntity In context.InstrumentGroupInstrumentEntities On result.InstrumentID Equals instrumentGroupInstrumentEntity.InstrumentId
                                    Where instrumentGroupInstrumentEntity.InstrumentGroupId = criteria.InstrumentGroupFilter
                                    Order By result.DisplayText
                                    Select result
                End If
                ' MoreLinq's DistinctBy works on in-memory sequences, so the query runs here and
                ' duplicates are removed client-side, keeping the first row per InstrumentID in
                ' the order the query returned.
                instrumentsForSelection = (From result In queryResult.DistinctBy(Function(mainResult) mainResult.InstrumentID)
                                           Select New StandardComboBoxItem With {
                                                .DisplayText = result.DisplayText,
                                                .Value = result.Value
                                           }).ToList()
            End Using
            Return instrumentsForSelection
        End Function

        Public Function GetInstrumentCount() As Integer
            Dim result As Integer

            Using context As New DocuProDataContext(_connectionString)
                Dim query = (From ie In context.InstrumentEntities
                             Select ie.InstrumentId)
                ' The count is computed by the database, so no instrument rows are loaded.
                result = query.Count()
            End Using
            Return result
        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DoNotTestThisCode)>
        Public Function GetInstrumentEntity(instrumentId As Integer, includeNavigationProperties As Boolean) As InstrumentEntity
            Dim result As InstrumentEntity

            Using context As New DocuProDataContext(_connectionString)
                Dim query = (From ie In context.InstrumentEntities
                             Where ie.InstrumentId = instrumentId
                             Select ie)
                If includeNavigationProperties Then
                    ' Eager loading fills these collections before the context is disposed, so
                    ' they can be read after the method returns.
                    query = query.Include("InstrumentGroups").Include("DepartmentInstruments")
                End If
                ' Gives Nothing when no instrument has the id, and throws if more than one row
                ' matches.
                result = query.SingleOrDefault()
            End Using
            Return result
        End Function

        Public Function GetInstrumentId(instrumentName As String) As Integer?
            Dim result As Integer? = Nothing

            Using context As New DocuProDataContext(_connectionString)
                Dim query = (From ie In context.InstrumentEntities
                             Where ie.Name = instrumentName
                             Select ie.InstrumentId)
                ' When no name matches, FirstOrDefault on an integer column gives 0 rather than
                ' Nothing. If several instruments share the name, no order is set, so any one of
                ' their ids may be returned.
                result = query.FirstOrDefault()
                ' A result of 0 is turned into Nothing, so an instrument whose id is 0 reads the
                ' same as a missing one.
                If result = 0 Then
                    result = Nothing
                End If
            End Using
            Return result
        End Function

        Public Function GetInstrumentName(instrumentCode As String) As String
            Dim result As String = String.Empty

            Using context As New DocuProDataContext(_connectionString)
                Dim query = (From ie In context.InstrumentEntities
                             Where ie.Code = instrumentCode
                             Select ie.Name)
                ' When no code matches, this replaces the String.Empty start value with Nothing,
                ' so callers must handle Nothing.
                result = query.FirstOrDefault()
            End Using
            Return result
        End Function

    End Class
End Namespace
