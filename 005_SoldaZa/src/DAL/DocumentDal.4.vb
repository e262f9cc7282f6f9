' Existence checks and small lookups over documents, their instrument rows and their page images.
' Each method opens its own data context with the class's connection string, runs one LINQ query
' and disposes the context before returning. The methods share no state beyond that connection
' string, so they can be called in any order.
Imports SoldaZa.Data
Imports DocuProCommon.Entities

Namespace DAL
    Partial Public Class DocumentDal

        Public Function DoesDocumentExist(documentNumber As String, book As String, page As String, volCert As String) As Boolean

            Using context = New DocuProDataContext(_connectionString)
                Dim docs = From di In context.DocumentInstrumentEntities
                           Join document In context.DocumentEntities On di.DocumentId Equals document.DocumentId
                           Where di.IsPrimary

                Dim results = From document In docs
                              Select DocNumber = document.document.DocumentNumber, DocID = document.document.DocumentId, DocBook = document.di.Book, DocPage = document.di.Page, DocVolCert = document.di.VolCert

                ' The query runs only when a document number, a page together with a non-blank
                ' book, or a vol/cert is given. For example, a book with no page, number or
                ' vol/cert skips straight to returning False.
                If Not String.IsNullOrEmpty(documentNumber) OrElse (Not String.IsNullOrEmpty(page) AndAlso Not String.IsNullOrWhiteSpace(book)) OrElse (Not String.IsNullOrEmpty(volCert)) Then
                    ' Rows without a document number are dropped before any filter is applied.
                    results = From doc In results Where doc.DocNumber IsNot Nothing Select doc

                    ' Appending "" turns a null column into an empty string before ToUpper. Only
                    ' the stored value is upper-cased; the argument is compared as given.
                    If Not String.IsNullOrEmpty(documentNumber) Then results = From q In results Where (q.DocNumber & "").ToUpper = documentNumber
                    If Not String.IsNullOrEmpty(book) Then results = From q In results Where (q.DocBook & "").ToUpper = book
                    If Not String.IsNullOrEmpty(page) Then results = From q In results Where (q.DocPage & "").ToUpper = page
                    If Not String.IsNullOrEmpty(volCert) Then results = From q In results Where (q.DocVolCert & "").ToUpper = volCert
                    Return results.Any()
                End If
                Return False
            End Using
        End Function

        Public Function DoesPageExist(documentId As Integer, pageNumber As Integer) As Boolean
            Using context = New DocuProDataContext(_connectionString)
                ' Returns True when any image row has both this document id and this page number.
                Dim results = From ie In context.ImageEntities
                              Where ie.DocumentId = documentId And ie.PageNumber = pageNumber
                              Select ie.ImageId

                Return results.Any()
            End Using
        End Function

        Public Function DoesDocumentExist(docNumber As String, departmentId As Integer) As Boolean
            Using context = New DocuProDataContext(_connectionString)
                ' Matches the document number exactly within a single department.
                Dim docs = From document In context.DocumentEntities
                           Where document.DocumentNumber = docNumber And document.DepartmentId = departmentId
                           Select document.DocumentId

                Return docs.Any()
            End Using
        End Function

        Public Function GetPagesInDocument(docNumber As String, departmentId As Integer) As Integer
            Using context = New DocuProDataContext(_connectionString)
                Dim docs = From document In context.DocumentEntities
                               Where document.DocumentNumber = docNumber And document.DepartmentId = departmentId

                ' Gives the page count of the first matching document, or -1 when none match.
                If docs.Any Then
                    Return docs.First.Pages.Value
                End If
                Return -1
            End Using
        End Function

        Public Function GetAllDocumentIds() As List(Of Integer)
            Using context = New DocuProDataContext(_connectionString)
                ' Returns every document id, sorted ascending.
                Dim ids = From de In context.DocumentEntities
                    Select de.DocumentId
                Return (From item In ids
                    Order By item).ToList
            End Using
        End Function
    End Class
End Namespace
