' Checks whether a PT55 sequence number is already taken this year and deletes documents by id,
' each call opening and disposing its own DocuProDataContext from _connectionString.
Imports System.Data.Entity
Imports DocuProCommon.Entities
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports SoldaZa.Data

Namespace DAL
Partial Public Class DocumentDal

    Public Function IsPT55SequenceNumberUsed(sequenceNumber As String, docIDToIgnore As Integer) As Boolean

        Using context As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' Only documents recorded in the current calendar year count, so undated ones never
            ' clash; passing a document's own id as docIDToIgnore lets it keep its number.
            Return (From pte In context.Pt55Entities
                    Join de In context.DocumentEntities
                    On pte.DocId Equals de.DocumentId
                    Where pte.SeqNumber = sequenceNumber And
                          de.DateRecorded.HasValue And
                          de.DateRecorded.Value.Year = Now.Year And
                          pte.DocId <> docIDToIgnore
                    Select pte.DocId).Any()
        End Using
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Too_Simple)>
    Public Sub RemoveDocument(documentId As Integer)
        Using context As DocuProDataContext = New DocuProDataContext(_connectionString)
            Dim document = (From de In context.DocumentEntities
                            Where de.DocumentId = documentId
                            Select de).SingleOrDefault()
            ' An unknown id is a silent no-op; SaveChanges runs only after a removal.
            If document IsNot Nothing Then
                context.DocumentEntities.Remove(document)
                context.SaveChanges()
            End If
        End Using
    End Sub

End Class
End Namespace
