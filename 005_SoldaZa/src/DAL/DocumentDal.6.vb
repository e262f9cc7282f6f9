' Provides read-only lookups of documents and their ids, with each method opening its own data
' context from the shared _connectionString and disposing it before returning. Documents can be
' found by number, by number and department, by primary key or by position within a package, and
' one method lists id, number and record date for a department. The id lookups return 0 when
' nothing matches, because FirstOrDefault and GetValueOrDefault yield the Long default, while the
' entity lookups return Nothing.
Imports DocuPro.Common.Utilities
Imports DocuProCommon
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports SoldaZa.Data
Imports DocuProSecUtil.Utilities

Namespace DAL
    Partial Public Class DocumentDal


        ''' <summary>
        ''' Return a document id.
        ''' </summary>
        Function GetDocumentIdByNumber(documentNumber As String) As Long

            ' If several documents share the number, the query has no ordering, so whichever row
            ' the database returns first wins.
            Using context As DocuProDataContext = New DocuProDataContext(_connectionString)
                Return (From documentEntity As DocumentEntity In context.DocumentEntities
                        Where documentEntity.DocumentNumber = documentNumber
                        Select documentEntity.DocumentId).FirstOrDefault()
            End Using

        End Function

        ''' <summary>
        ''' Return a document id by both document number and department.
        ''' </summary>
        Function GetDocumentIdByNumberAndDepartment(documentNumber As String, departmentID As Integer) As Long

            Using context As DocuProDataContext = New DocuProDataContext(_connectionString)
                ' Both conditions must hold, so a document whose DepartmentId is null never
                ' matches.
                Return (From documentEntity As DocumentEntity In context.DocumentEntities
                        Where documentEntity.DocumentNumber = documentNumber And documentEntity.DepartmentId = departmentID
                        Select documentEntity.DocumentId).FirstOrDefault()
            End Using

        End Function


        ''' <summary>
        ''' Retrieve a document based on the primary key
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ExtensiveMocking)>
        Function GetDocumentEntity(documentId As Integer, includeDocInstruments As Boolean, Optional includeLegals As Boolean = False, Optional includeImages As Boolean = False, Optional includeParties As Boolean = False) As DocumentEntity

            Using context As DocuProDataContext = New DocuProDataContext(_connectionString)
                Dim query = (From documentEntity In context.DocumentEntities
                             Where documentEntity.DocumentId = documentId
                             Select documentEntity)
                ' Related collections are requested only before the query runs, because the
                ' context is disposed on return and anything not included here is not loaded for
                ' the caller.
                If includeDocInstruments Then
                    query = query.Include("DocumentInstruments")
                End If
                If includeLegals Then query = query.Include("Legals")
                If includeImages Then query = query.Include("Images")
                If includeParties Then query = query.Include("Parties")
                ' SingleOrDefault throws if more than one row matches; filtering on the primary
                ' key keeps the result to one row or none.
                Return query.SingleOrDefault
            End Using

        End Function

        ''' <summary>
        ''' Retrieve a document based on the document number
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ExtensiveMocking)>
        Function GetDocumentEntityByNumber(documentNumber As String, departmentFilter As Integer?, includeDocInstruments As Boolean) As DocumentEntity

            Using context As DocuProDataContext = New DocuProDataContext(_connectionString)
                Dim query = (From documentEntity In context.DocumentEntities
                             Where documentEntity.DocumentNumber = documentNumber
                             Select documentEntity)
                If includeDocInstruments Then
                    ' This lambda form loads each DocumentInstrument together with its
                    ' InstrumentEntity, not just the link rows.
                    query = query.Include(Function(item) item.DocumentInstruments.[Select](Function(itemb) itemb.InstrumentEntity))
                End If
                ' With no filter, every department is searched, so a number used in two
                ' departments makes SingleOrDefault throw. With a filter of 3, only rows whose
                ' DepartmentId has a value equal to 3 remain.
                If departmentFilter IsNot Nothing Then
                    query = query.Where(Function(item) item.DepartmentId.HasValue AndAlso item.DepartmentId.Value = departmentFilter)
                End If

                Return query.SingleOrDefault
            End Using

        End Function


        ''' <summary>
        ''' Retrieve a document based on the package id and the sequence number in package.
        '''   makes assumption that only 1 row should exist.
        ''' </summary>
        ''' <param name="packageID">primary database identifier</param>
        ''' <param name="documentSequence">order within package</param>
        Function GetDocumentIDForEPackageAndSequence(packageID As Long, documentSequence As Integer) As Long
            Using myContext As DocuProDataContext = New DocuProDataContext(_connectionString)

                ' A repeated package and sequence pair makes SingleOrDefault throw. DocumentID is
                ' nullable, so both "no row" and "row with a null DocumentID" come back as 0.
                Return (From eDocEntity As EPackageDocumentEntity In myContext.EPackageDocumentEntities
                        Where eDocEntity.EPackageID = packageID And eDocEntity.DocumentSequence = documentSequence
                        Select eDocEntity.DocumentID).SingleOrDefault.GetValueOrDefault
            End Using
        End Function


        ''' <summary>
        ''' Returns one item per document in the department, sorted by ascending DocumentId, or an
        ''' empty list when there are none.
        ''' </summary>
        Function GetDocumentIdNumberRecordDateForDepartment(departmentId As Integer) As List(Of DocumentIdNumberRecordDate)

            Using context As DocuProDataContext = New DocuProDataContext(_connectionString)

                ' The projection copies DateRecorded into RecordDate, and ToList runs the query
                ' while the context is still open.
                Dim foo = (From documentEntity As DocumentEntity In context.DocumentEntities
                           Where documentEntity.DepartmentId = departmentId
                           Order By documentEntity.DocumentId).Select(Function(result) New DocumentIdNumberRecordDate() With {.DocumentID = result.DocumentId, .DocumentNumber = result.DocumentNumber, .RecordDate = result.DateRecorded}).ToList()

                Return foo
            End Using
        End Function


    End Class
End Namespace
