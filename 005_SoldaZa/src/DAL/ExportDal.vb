' Builds grantor/grantee export rows for a set of documents with one query that joins documents to
' their instrument links and instruments, keeping only primary links. Each call opens its own data
' context on the connection string chosen at construction.
Imports SoldaZa.Data
Imports Microsoft.Practices.Prism
Imports Microsoft.Practices.Prism.Events
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Core.EventAggregation
Imports DocuProCommon.POCO

Namespace DAL
Public Class ExportDal

    Private ReadOnly _connectionString As String

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Property)>
    Public Sub New()
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Property)>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
    End Sub

    ''' <summary>
    ''' The document number, primary instrument name and record date of each of the documents, one
    ''' row per document that has a primary instrument; the party fields are left for the caller.
    ''' </summary>
    Public Function GetDataForGrantorGranteeCSVExport(documentIds As List(Of Integer)) As List(Of GrantorGranteeExport)
        ' ToList runs the query before the Using block disposes the context; returning the query
        ' unmaterialized would leave the caller enumerating against a disposed context.
        Using context As New DocuProDataContext(_connectionString)
            ' Both joins are inner, so a document with no primary link gives no row and one with
            ' two primary links gives two; an empty id list returns an empty list, and with no
            ' Order By the row order is whatever the database returns.
            Return (From documentEntity In context.DocumentEntities
                    Join documentInstrumentEntity In context.DocumentInstrumentEntities On documentEntity.DocumentId Equals documentInstrumentEntity.DocumentId
                    Join instrumentEntity In context.InstrumentEntities On documentInstrumentEntity.InstrumentId Equals instrumentEntity.InstrumentId
                    Where documentIds.Contains(documentEntity.DocumentId) AndAlso documentInstrumentEntity.IsPrimary
                    Select New GrantorGranteeExport With {
                        .DocumentId = documentEntity.DocumentId,
                        .DocumentNumber = documentEntity.DocumentNumber,
                        .InstrumentName = instrumentEntity.Name,
                        .RecordDateTime = documentEntity.DateRecorded
                    }).ToList()
        End Using
    End Function
End Class
End Namespace
