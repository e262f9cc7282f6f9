' Reads document data through a data context built from _connectionString: page images for many
' documents, and the notes, number and primary instrument of one document. Each method opens its
' own context inside a Using block, queries it, and returns the results after the context is
' disposed. The image query runs in batches of up to 1000 document ids, and the batches are merged
' and sorted by page number at the end.
Imports DocuProCommon
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Criteria
Imports DocuProCommon.CustomExceptions
Imports DocuProCommon.Enums
Imports DocuProCommon.Interfaces.DataAccess
Imports DocuProCommon.POCO
Imports SoldaZa.DTO
Imports SoldaZa.Enums
Imports Microsoft.Practices.Prism
Imports System.Data.SqlClient
Imports DocuProCommon.Utils
Imports System.Data.Common
Imports DocuProCommon.Specifications
Imports DocuProCommon.Entities
Imports System.Data.Entity
Imports MoreLinq
Imports SoldaZa.Data


Namespace DAL
	Partial Public Class DocumentDal

#Region "Read"

		''' <summary>
		''' Gets all of the Document Images for the Documents and includes the related Document Number.
		''' </summary>
		''' <param name="criteria"></param>
		''' <returns></returns>
		Public Function GetDocumentImagesForDocuments(criteria As GetDocumentImagesCriteria) As List(Of POCO.DocumentImage)
			Dim documentImages = New List(Of POCO.DocumentImage)
			' Fetched once, before the loop, and reused by every batch to set IsPrivate on each
			' image.
			Dim privateImageTypeIds = GetPrivateImageTypeIds()

			Using dataContext = New SoldaZa.Data.DocuProDataContext(_connectionString)
				Dim remainingDocumentIds As List(Of Integer) = New List(Of Integer)()
				' This holds the total id count, not a batch size. For example, 2500 ids give
				' three batches of 1000, 1000 and 500. An empty id list skips the loop and returns
				' an empty list.
				Dim chunkSize = criteria.DocumentIds.Count()
				Dim takeCount = 0
				remainingDocumentIds.AddRange(criteria.DocumentIds)

				While takeCount < chunkSize
					Dim documentIds As List(Of Integer) = remainingDocumentIds.Take(1000).ToList()
					takeCount += documentIds.Count()
					' Removing the taken ids from the front lets the next Take(1000) return the
					' next batch.
					remainingDocumentIds.RemoveRange(0, documentIds.Count())

					' Each query filters on one batch of at most 1000 ids. The image path is built
					' as ResourcePath\Images\RelativePath\Filename. A null page number becomes
					' page 0.
					Dim query = From imageEntity In dataContext.ImageEntities
								Join documentEntity In dataContext.DocumentEntities On imageEntity.DocumentId Equals documentEntity.DocumentId
								Where imageEntity.DocumentId.HasValue And
							   documentIds.Contains(imageEntity.DocumentId.Value)
								Order By imageEntity.PageNumber
								Select New POCO.DocumentImage With {
										.DocumentId = imageEntity.DocumentId,
										.DocumentNumber = documentEntity.DocumentNumber,
										.ImagePath = criteria.ResourcePath & "\Images\" & imageEntity.RelativePath & "\" & imageEntity.Filename,
										.IsPrivate = privateImageTypeIds.Contains(imageEntity.ImageTypeId),
										.LastModifiedDate = imageEntity.LastModified,
										.PageNumber = If(imageEntity.PageNumber.HasValue, imageEntity.PageNumber.Value, 0)
			}

					' These filters are added before ToList, so they are part of the query that
					' runs for this batch.
					If Not criteria.IncludePrivateImages Then
						query = query.Where(Function(result) Not result.IsPrivate)
					End If

					' When PageFilter is Nothing or empty, images from every page are returned.
					If criteria.PageFilter IsNot Nothing AndAlso criteria.PageFilter.Any() Then
						query = query.Where(Function(result) criteria.PageFilter.Contains(result.PageNumber))
					End If

					documentImages.AddRange(query.ToList())
				End While
			End Using

			' Each batch is sorted only within itself, so the merged list is sorted again. OrderBy
			' is stable, so images with equal page numbers keep their batch order.
			Return documentImages.OrderBy(Function(image) image.PageNumber).ToList()
		End Function


		''' <summary>
		''' Gets the Document Note for the Document based on the Document ID field.
		''' </summary>
		''' <param name="documentId"></param>
		''' <returns></returns>
		Public Function GetDocumentNotes(documentId As Integer) As String
			Dim documentNote As String

			Using dataContext = New SoldaZa.Data.DocuProDataContext(_connectionString)
				' SingleOrDefault returns Nothing when no document matches and throws when more
				' than one does.
				documentNote = (From documentEntity In dataContext.DocumentEntities
								Where documentEntity.DocumentId = documentId
								Select documentEntity.Notes).SingleOrDefault()

			End Using

			' A missing document and a null note both return an empty string.
			Return If(documentNote Is Nothing, String.Empty, documentNote)
		End Function


		''' <summary>
		''' Gets the Document Number for the Document based on the Document ID field.
		''' </summary>
		''' <param name="documentId"></param>
		''' <returns></returns>
		Public Function GetDocumentNumberForDocumentID(documentId As Integer) As String
			Dim documentNumber As String

			Using dataContext = New SoldaZa.Data.DocuProDataContext(_connectionString)
				documentNumber = (From documentEntity In dataContext.DocumentEntities
								  Where documentEntity.DocumentId = documentId
								  Select number = documentEntity.DocumentNumber).SingleOrDefault()

			End Using

			' As with notes, a missing document or a null number returns an empty string.
			Return If(documentNumber Is Nothing, String.Empty, documentNumber)
		End Function

		''' <summary>
		''' Gets the Document Instrument Entity for the Document that is marked as the Primary Instrument.
		''' </summary>
		''' <param name="documentId"></param>
		''' <returns></returns>
		<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Wrapper)>
		Public Function GetPrimaryDocumentInstrumentEntity(documentId As Integer, includeInstrumentEntity As Boolean) As DocumentInstrumentEntity
			Dim primaryDocumentInstrument As DocumentInstrumentEntity

			Using dataContext = New SoldaZa.Data.DocuProDataContext(_connectionString)
				Dim query = (From die In dataContext.DocumentInstrumentEntities
							Where die.DocumentId = documentId AndAlso die.IsPrimary
							Select die)

				' Include loads the InstrumentEntity navigation property in the same query, while
				' the context is still open.
				If includeInstrumentEntity Then
					query = query.Include("InstrumentEntity")
				End If

				' Returns Nothing when the document has no primary instrument, and throws if it
				' has more than one.
				primaryDocumentInstrument = query.SingleOrDefault()

			End Using

			Return primaryDocumentInstrument
		End Function


#End Region

	End Class


End Namespace
