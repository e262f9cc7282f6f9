Imports SoldaZa.Data

Namespace DAL

    ''' <summary>
    ''' Queries over many documents, run 1000 document ids at a time: a longer Contains list makes the SQL too big.
    ''' </summary>
    Friend Module DocumentBatches

        ''' <summary>
        ''' Runs the query on one context for each batch of at most 1000 of the document ids and returns all the rows in
        ''' batch order; the caller's list is left as it is.
        ''' </summary>
        Friend Function ForEachThousandDocuments(Of T)(connectionString As String, documentIds As List(Of Integer), query As Func(Of DocuProDataContext, List(Of Integer), IEnumerable(Of T))) As List(Of T)
            Dim results As New List(Of T)

            Using db = New DocuProDataContext(connectionString)
                Dim thousandDocumentsList As New List(Of Integer)
                thousandDocumentsList.AddRange(documentIds)

                While thousandDocumentsList.Any()
                    Dim thousandDocuments = thousandDocumentsList.Take(1000).ToList()
                    thousandDocumentsList.RemoveRange(0, thousandDocuments.Count)
                    results.AddRange(query(db, thousandDocuments))
                End While
            End Using

            Return results
        End Function

    End Module

End Namespace
