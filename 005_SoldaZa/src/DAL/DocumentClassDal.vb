' Looks up which classes are attached to a list of documents, querying the database in batches of
' at most 1000 document ids and collecting the joined document id, class id and class name of each
' match. The connection string is fixed when the object is built and used for one context per
' lookup.
Imports System.Data.Entity
Imports DocuProCommon.POCO
Imports DocuProCommon.Entities
Imports SoldaZa.Data

Namespace DAL
    Public Class DocumentClassDal
#Region "Props"
        Private ReadOnly _connectionString As String

#End Region

#Region "Constructors"
        <Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
        Public Sub New()
            ' The parameterless constructor reads the connection string from application settings.
            _connectionString = My.Settings.PrimaryConnectionString
        End Sub

        <Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
        Public Sub New(ByVal connectionString As String)
            _connectionString = connectionString
        End Sub

#End Region

#Region "Methods"
        Public Function GetClassesByDocumentId(documentIds As List(Of Integer)) As List(Of DocumentClass)

            Dim result = New List(Of DocumentClass)()

            Using docProDbContext = New DocuProDataContext(_connectionString)
                Dim remainingDocIds = New List(Of Integer)()
                Dim total As Integer = documentIds.Count()

                Dim current As Integer = 0
                Dim BatchIds As List(Of Integer)

                remainingDocIds.AddRange(documentIds)

                ' Ids are consumed from the front, so 2500 ids run three queries of 1000, 1000 and
                ' 500; an empty list runs none and returns an empty list.
                While (current < total)
                    BatchIds = remainingDocIds.Take(1000).ToList()

                    current += BatchIds.Count()
                    remainingDocIds.RemoveRange(0, BatchIds.Count())

                    ' Sorting by document id applies within each batch only, so results are
                    ' grouped by batch first.
                    Dim chunk As List(Of DocumentClass) = (From docClass In docProDbContext.DocumentClassEntities
                        Join foundClass In docProDbContext.ClassEntities On docClass.ClassId Equals foundClass.ClassId
                        Order By docClass.DocumentId
                        Where
                            BatchIds.Contains(docClass.DocumentId)
                        Select New DocumentClass With {
                            .DocumentId = docClass.DocumentId,
                            .ClassID = docClass.ClassId,
                            .ClassName = If(foundClass Is Nothing, String.Empty, foundClass.ClassName)
                        }).ToList()

                    result.AddRange(chunk)
                End While

            End Using

            Return result

        End Function
#End Region
    End Class
End Namespace
