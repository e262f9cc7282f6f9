' Fetches collateral details (make, year, VIN, notes) for a set of document ids, querying the
' database in batches of at most 1000 ids and merging every batch's rows into one list. The
' connection string is fixed at construction, and each call opens and disposes its own data
' context.
Imports DocuProCommon.Entities
Imports DocuProCommon.POCO
Namespace DAL
    Public Class CollateralInformationDal
        Private ReadOnly _connectionString As String


        <Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
        Public Sub New()
            _connectionString = My.Settings.PrimaryConnectionString
        End Sub

        <Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
        Public Sub New(connectionString As String)
            _connectionString = connectionString
        End Sub

        ''' <summary>
        ''' documentIds must not be Nothing; an empty list skips the loop and returns an empty list.
        ''' Rows are ordered by DocumentId only within each batch.
        ''' </summary>
        Public Function GetCollateralInformationByDocumentId(documentIds As List(Of Integer)) As List(Of CollateralInformation)
            Dim collateralInformationList As New List(Of CollateralInformation)()
            Using context As New Data.DocuProDataContext(_connectionString)

                Dim localDocumentIds = New List(Of Integer)()
                Dim count = documentIds.Count
                Dim indexStart = 0
                ' Batches are removed from this copy, so the caller's list stays unchanged.
                localDocumentIds.AddRange(documentIds)
                While indexStart < count
                    ' With 2500 ids, batches are 1000, 1000 and 500, and indexStart reaches 2500.
                    Dim ids = localDocumentIds.Take(1000).ToList()
                    collateralInformationList.AddRange((From collateralResult In context.CollateralEntities
                                                        Where collateralResult.DocumentId.HasValue AndAlso ids.Contains(collateralResult.DocumentId)
                                                        Order By collateralResult.DocumentId
                                                        Select New CollateralInformation With {
                                                            .DocumentId = collateralResult.DocumentId,
                                                            .Make = collateralResult.Make,
                                                            .Notes = collateralResult.Notes,
                                                            .Year = collateralResult.Year,
                                                            .VIN = collateralResult.VIN}).ToList())
                    ' Rows without a DocumentId are never returned.
                    indexStart += ids.Count
                    localDocumentIds.RemoveRange(0, ids.Count)
                End While
            End Using
            Return collateralInformationList
        End Function

    End Class
End Namespace
