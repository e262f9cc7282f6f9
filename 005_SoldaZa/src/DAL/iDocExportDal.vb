Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.iDocSync
Imports SoldaZa.Data
Imports System.Data.Entity
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes

Namespace DAL
    Partial Public Class iDocExportDal

#Region "Constructors"

        ''' <summary>
        ''' The notification methods build their own context and never use this connection string.
        ''' </summary>
        Private ReadOnly _connectionString As String

        <ExcludeFromCodeCoverage>
        Public Sub New()
            _connectionString = My.Settings.PrimaryConnectionString
        End Sub

        <ExcludeFromCodeCoverage>
        Public Sub New(ByVal connectionString As String)
            _connectionString = connectionString
        End Sub

#End Region

#Region "iDoc Sync Notifications"

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AreDatabaseCalls)>
        Public Function AddIDocSyncNotification(ByVal notification As IDocSyncNotificationEntity) As Long
            Using context = New ApexProductsDataContext()
                context.IDocSyncNotificationEntities.Add(notification)
                context.SaveChanges()
            End Using

            Return notification.Id
        End Function

        Public Function DoesCustomerHaveiDocSyncHistory(customerId As Integer) As Boolean
            Using context = New ApexProductsDataContext()
                ' An empty match gives False.
                Return context.IDocSyncNotificationEntities.Where(Function(ne) ne.CustomerId = customerId).Select(Function(ne) ne.Id).Any()
            End Using
        End Function

        Public Function GetGovernmentLotsForExport(townshipLength As Integer, usePrefix As Boolean, useSuffix As Boolean, rangeLength As Integer) As GovernmentLots
            Dim governmentLots = New GovernmentLots()

            Using connection = New DocuProDataContext(_connectionString)
                ' This is an inner join. A section with no lot, or a lot with no section, is left
                ' out.
                Dim joined = (From trsEntity In connection.TownshipRangeSectionEntities
                              Join governmentLotEntity In connection.GovernmentLotEntities
                              On trsEntity.TownshipRangeSectionID Equals governmentLotEntity.TownshipRangeSectionID
                              Select trsEntity.Township,
                                     trsEntity.TownshipDirection,
                                     trsEntity.Range,
                                     trsEntity.RangeDirection,
                                     trsEntity.Section,
                                     governmentLotEntity.Lot,
                                     governmentLotEntity.LegalCompare).ToList()

                ' GovernmentLot is built in memory, since Entity Framework cannot translate a
                ' parameterised constructor.
                governmentLots.Lots = joined.Select(Function(j) New GovernmentLot(j.Township, j.TownshipDirection, j.Range, j.RangeDirection, j.Section, j.Lot, j.LegalCompare, townshipLength, usePrefix, useSuffix, rangeLength)).ToList()
            End Using

            Return governmentLots
        End Function

#End Region

#Region "iDoc Export"

        Public Function GetNewAndChangeHistoricalIndexIdsForiDocExport(criteria As iDocExportCriteria) As List(Of Integer)
            Dim newAndChangesIds As List(Of Integer)

            Using connection = New DocuProDataContext(_connectionString)
                Dim exportEndDate As Date

                If criteria.LastSyncDateTime.HasValue Then
                    ' The window is open on both ends. For a sync time T it covers changes after T
                    ' and before T plus 100 years.
                    exportEndDate = criteria.LastSyncDateTime.Value.AddYears(100)
                Else
                    ' This writes back to the caller's criteria. With no last sync date the window
                    ' starts at this call's time, so only rows changed after now can match.
                    criteria.LastSyncDateTime = Now()
                    exportEndDate = Now.AddYears(100)
                End If

                Dim dbSet As DbSet(Of HistoricalIndexListingEntity) = connection.HistoricalIndexListingEntities
                newAndChangesIds = dbSet.Where(Function(hie) hie.LastModifiedDateTime > criteria.LastSyncDateTime.Value And hie.LastModifiedDateTime < exportEndDate).Select(Function(hie) hie.HistoricalIndexListingId).ToList()
            End Using

            Return newAndChangesIds
        End Function

        Public Function GetRemovalsForiDocExport(lastSyncDateTime As Date?) As iDocExportRemovals
            Dim removals = New iDocExportRemovals()

            Using connection = New DocuProDataContext(_connectionString)
                ' Contains matches these phrases anywhere in the title.
                Dim query = connection.EventLogEntities.Where(Function(eventLogEntity) eventLogEntity.Title.Contains("Flagged For Removal") _
                Or eventLogEntity.Title.Contains("Document Deleted")).Select(Function(eventLogEntity) eventLogEntity)

                If lastSyncDateTime.HasValue Then
                    ' This bound is inclusive, unlike the index export's. An event stamped exactly
                    ' at the last sync is returned. With no date, every matching event is
                    ' returned.
                    query = query.Where(Function(result) result.EventDateTime >= lastSyncDateTime.Value)
                End If

                ' The rows are loaded first because the private document-number helper cannot run
                ' inside the database query.
                Dim results = query.ToList()

                removals.RemovalDocuments = results.Select(Function(result) New RemovalDocument() With {
                                                       .DocumentNumber = _DetermineDocumentNumberForRemovalDocument(result.Details, result.Title)
                                                           }).ToList()
            End Using

            Return removals
        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AreDatabaseUpdates)>
        Public Sub UpdateIDocSyncNotification(ByVal notification As IDocSyncNotificationEntity)
            Using context = New ApexProductsDataContext()

                ' SingleOrDefault throws if more than one row shares the Id.
                Dim existing = context.IDocSyncNotificationEntities.Where(Function(ne) ne.Id = notification.Id).Select(Function(ne) ne).SingleOrDefault()
                ' An unknown Id is ignored and nothing is saved.
                If existing IsNot Nothing Then
                    existing.CustomerId = notification.CustomerId
                    existing.EndDateTime = notification.EndDateTime
                    existing.Message = notification.Message
                    existing.RecordCount = notification.RecordCount
                    existing.StartDateTime = notification.StartDateTime
                    existing.Success = notification.Success
                    existing.Type = notification.Type

                    context.SaveChanges()
                End If
            End Using
        End Sub

#End Region

    End Class
End Namespace
