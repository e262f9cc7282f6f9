' Reads document data for callers and builds pieces of the recording-volume charts. Each public
' retrieval method opens its own DocuProDataContext on _connectionString and disposes it before
' returning, so no query state carries over between calls. Private images are left out in one of
' two ways: by joining on the image type's IsPrivate flag, or by the type ids from
' GetPrivateImageTypeIds.
Imports DocuProCommon
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.Lookups
Imports MoreLinq

Namespace DAL
Partial Public Class DocumentDal

#Region "Private Fields"

#End Region

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestedByIntegrationTest)>
    Private Sub _LoadERecordingBreakdownsForRecordingVolumeBySource(dataPoint As RecordingVolumeBySourceDataPoint, matchedItems As List(Of InitialRecordingVolumeBySourceDataPoint))
        ' A Nothing list leaves the data point's vendor breakdown as it was.
        If matchedItems Is Nothing Then
            Exit Sub
        End If
        ' Each matched item adds one to its vendor's count; for example, items with vendors "A",
        ' blank, "A" give A = 2 and Unknown = 1.
        For Each matchedItem As InitialRecordingVolumeBySourceDataPoint In matchedItems
            ' Matches on the vendor name as it is recorded (blank as "Unknown"), and SingleOrDefault
            ' throws if two breakdown entries share a name.
            Dim recordingVolumeBySourceERecordingBreakdown = dataPoint.eRecordingVendorBreakdown.SingleOrDefault(Function(eRecordingBreakdown) eRecordingBreakdown.VendorName = If(String.IsNullOrWhiteSpace(matchedItem.ERecordingVendor), "Unknown", matchedItem.ERecordingVendor))
            If recordingVolumeBySourceERecordingBreakdown IsNot Nothing Then
                recordingVolumeBySourceERecordingBreakdown.DocumentCount += 1
            Else
                dataPoint.eRecordingVendorBreakdown.Add(New RecordingVolumeBySourceERecordingBreakdown With {.DocumentCount = 1, .VendorName = If(String.IsNullOrWhiteSpace(matchedItem.ERecordingVendor), "Unknown", matchedItem.ERecordingVendor)})
            End If
        Next
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestedByIntegrationTest)>
    Private Function _DetermineHourlyChartLabel(hour As Integer) As String
        Dim today = DateTime.Today
        ' Hour must be 0 to 23, or the DateTime constructor throws.
        Dim startTime = New DateTime(today.Year, today.Month, today.Day, hour, 0, 0)
        ' The end time is 59:59.998 past the start hour, so with a US culture hour 13 gives "1:00
        ' PM - 1:59 PM" rather than ending on the next hour.
        Return String.Format("{0} - {1}", startTime.ToShortTimeString, startTime.AddHours(1).AddMilliseconds(-2).ToShortTimeString)
    End Function

#Region "Retrieval Methods"

    Public Function GetEarliestDocumentRecordedDate() As DateTime
        Using context = New Data.DocuProDataContext(_connectionString)
            ' If no document has a recorded date yet, Min yields Nothing and today is given.
            Return context.DocumentEntities.Min(Function(document) document.DateRecorded).GetValueOrDefault(DateTime.Today)
        End Using
    End Function

    Public Function GetImagesForDocument(documentId As Integer) As List(Of Entities.ImageEntity)
        Using context = New Data.DocuProDataContext(_connectionString)
            ' The inner join also drops any image whose ImageTypeId has no matching image type
            ' row, not only the private ones.
            Dim images = (From item In context.ImageEntities
                         Join imageType In context.ImageTypeEntities On item.ImageTypeId Equals imageType.ImageTypeId
                         Where item.DocumentId = documentId And imageType.IsPrivate = False
                         Select item).ToList()

            Return images
        End Using
    End Function

    Public Function GetRecordingYearsForSelection() As List(Of StandardComboBoxItem)
        Using context = New Data.DocuProDataContext(_connectionString)
            ' Documents with no recorded date are skipped, and each year appears once, newest
            ' first; recorded years 2021, 2019, 2021 give 2021 then 2019.
            Return context.DocumentEntities.Where(Function(documentEntity As Entities.DocumentEntity) documentEntity.DateRecorded.HasValue).Select(Function(documentEntity As Entities.DocumentEntity) New StandardComboBoxItem With {.DisplayText = documentEntity.DateRecorded.Value.Year.ToString, .Value = documentEntity.DateRecorded.Value.Year}).DistinctBy(Function(item) item.Value).OrderByDescending(Function(item) item.Value).ToList
        End Using
    End Function

    Public Function GetTotalImageCountForDocuments(documentIds As List(Of Integer), includePrivateImages As Boolean) As Integer
        Using context = New Data.DocuProDataContext(_connectionString)
            ' Every image of the listed documents is loaded into memory, and the first count
            ' includes private images.
            Dim images = (From imageEntity In context.ImageEntities Where documentIds.Contains(imageEntity.DocumentId) Select imageEntity).ToList
            Dim totalImageCount = images.Count

            If includePrivateImages = False Then
                ' The private images are dropped by recounting the loaded list against these type
                ' ids, so there is no second database query for images.
                Dim privateImageTypeIds = GetPrivateImageTypeIds()
                totalImageCount = images.Where(Function(img) Not privateImageTypeIds.Contains(img.ImageTypeId)).Count
            End If

            Return totalImageCount
        End Using
    End Function

    Public Function GetUCCDescription(documentId As Integer) As String
        Using context = New Data.DocuProDataContext(_connectionString)
            Dim description = (From documentEntity In context.DocumentEntities
                             Where documentEntity.DocumentId = documentId Select documentEntity.UCCDescription).SingleOrDefault
            ' An unknown document id and a document with no description both return an empty
            ' string.
            Return If(description Is Nothing, String.Empty, description)
        End Using
    End Function

#End Region

End Class
End Namespace
