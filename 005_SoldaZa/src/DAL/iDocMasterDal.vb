' Reads from and writes to the master database through IDocMasterDBContext. Each method opens its
' own short-lived context on the stored connection string, runs one query or save, and disposes
' the context, so no tracked entities carry from one call to the next. Counties are looked up by
' key to get their id, connection details, image path and last document-alert time. History and
' purchase-history tables are checked only for whether a matching row exists. Document-alert
' support reads licensed active counties, pairs each user alert setting with its field rows,
' records alert history, and reads or writes a county's last-alert timestamp.
Imports System.Configuration
Imports System.Data.Entity
Imports System.Linq.Expressions
Imports DocuProCommon
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities.iDocMaster
Imports DocuProCommon.Enums

Namespace DAL
    Public Class iDocMasterDal
        ''' <summary>
        ''' Set once by a constructor. It stays Nothing when the parameterless constructor finds no
        ''' "Master" entry, and every method then passes that Nothing to the context.
        ''' </summary>
        Private ReadOnly _connectionString As String

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.IsConfigurationBased)>
        Public Sub New()
            ' Checked first so that a missing "Master" entry leaves the field unset instead of
            ' throwing here.
            If ConfigurationManager.ConnectionStrings("Master") IsNot Nothing Then
                _connectionString = ConfigurationManager.ConnectionStrings("Master").ConnectionString
            End If
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.IsConfigurationBased)>
        Public Sub New(connectionString As String)
            ' Used as given, so callers can point the class at a database other than the
            ' configured one.
            _connectionString = connectionString
        End Sub

        Public Sub AddDocumentAlertHistory(documentAlert As DocumentAlertHistoryEntity)
            Using context = New Data.IDocMasterDBContext(_connectionString)
                ' Add followed by SaveChanges inserts the row at once. The entity is tracked only
                ' by this context, which is disposed on return.
                context.DocumentAlertHistoryEntities.Add(documentAlert)
                context.SaveChanges()
            End Using
        End Sub

        Public Function DoesDocumentHaveHistory(countyId As Integer, iDocDocumentID As Integer) As Boolean
            ' Type 1 in HistoryEntities marks document history. DoesImageHaveHistory queries the
            ' same table with type 2.
            Dim historyType As Integer = 1

            Using context = New Data.IDocMasterDBContext(_connectionString)
                ' Only Id is selected, and Any stops at the first match, so no full history rows
                ' are loaded.
                Dim results = From he In context.HistoryEntities
                              Where he.CountyId = countyId _
                              And he.ItemId = iDocDocumentID _
                              And he.Type = historyType
                              Select he.Id

                Return results.Any()
            End Using
        End Function

        ''' <summary>
        ''' Matches the document on DocId. The image variant matches on ImageId instead.
        ''' </summary>
        Public Function DoesDocumentHavePurchaseHistory(countyId As Integer, iDocDocumentID As Integer) As Boolean
            Using context = New Data.IDocMasterDBContext(_connectionString)
                Dim results = From phe In context.PurchaseHistoryEntities
                              Where phe.CountyId = countyId _
                              And phe.DocId = iDocDocumentID
                              Select phe.Id

                Return results.Any()
            End Using
        End Function

        Public Function DoesImageHaveHistory(countyId As Integer, iDocDocumentID As Integer) As Boolean
            ' Apart from this type value, the query is the same as DoesDocumentHaveHistory, so the
            ' id is still compared with ItemId.
            Dim historyType As Integer = 2

            Using context = New Data.IDocMasterDBContext(_connectionString)
                Dim results = From he In context.HistoryEntities
                              Where he.CountyId = countyId _
                              And he.ItemId = iDocDocumentID _
                              And he.Type = historyType
                              Select he.Id

                Return results.Any()
            End Using
        End Function

        Public Function DoesImageHavePurchaseHistory(countyId As Integer, imageId As Integer) As Boolean
            Using context = New Data.IDocMasterDBContext(_connectionString)
                Dim results = From phe In context.PurchaseHistoryEntities
                              Where phe.CountyId = countyId _
                              And phe.ImageId = imageId
                              Select phe.Id

                Return results.Any()
            End Using
        End Function

        Public Function GetCustomerId(countyKey As String) As Integer
            Using context = New Data.IDocMasterDBContext(_connectionString)
                ' An unknown key returns 0, the Integer default. If more than one county shares
                ' the key, SingleOrDefault throws.
                Dim results = From ce In context.CountyEntities
                              Where ce.Key = countyKey _
                              Select ce.Id

                Return results.SingleOrDefault()
            End Using
        End Function

        Public Function GetCountyConnectionInfo(countyKey As String) As POCO.iDocMaster.iDocCountyConnectionInfo
            Using context = New Data.IDocMasterDBContext(_connectionString)
                ' Only the server and database name are projected, so the query reads just those
                ' two columns. An unknown key returns Nothing.
                Dim results = From ce In context.CountyEntities
                              Where ce.Key = countyKey _
                              Select New POCO.iDocMaster.iDocCountyConnectionInfo With {
                                  .DatabaseServer = ce.DatabaseServer,
                                  .DatabaseName = ce.DatabaseName
                              }

                Return results.SingleOrDefault()
            End Using
        End Function

        Public Function GetCountyImagePath(countyKey As String) As String
            Using context = New Data.IDocMasterDBContext(_connectionString)
                ' Returns Nothing when no county has the key.
                Dim results = From ce In context.CountyEntities
                              Where ce.Key = countyKey _
                              Select ce.ImagePath

                Return results.SingleOrDefault()
            End Using
        End Function

        Public Function GetAllDocAlertCounties() As List(Of CountyEntity)
            Using context = New Data.IDocMasterDBContext(_connectionString)
                Dim results = From ce In context.CountyEntities
                              Where ce.LicensedForDocumentAlerts _
                              AndAlso ce.Active IsNot Nothing _
                              AndAlso ce.Active
                              Select ce

                Return results.ToList()
            End Using
        End Function

        Public Function GetDocumentAlertSettings() As List(Of POCO.iDocMaster.DocumentAlert)
            ' The list starts empty and is returned as it is when no settings exist, so the caller
            ' never gets Nothing.
            Dim alertList As List(Of POCO.iDocMaster.DocumentAlert) = New List(Of POCO.iDocMaster.DocumentAlert)()

            Using context = New Data.IDocMasterDBContext(_connectionString)
                Dim alertSettingResults = From alert In context.UserDocumentAlertSettingEntities
                                          Select alert

                Dim alerts As List(Of UserDocumentAlertSettingEntity) = alertSettingResults.ToList()

                For Each alert As UserDocumentAlertSettingEntity In alerts
                    ' This query runs once per setting, so N settings cost N+1 database round
                    ' trips.
                    Dim alertFieldResults = From ce In context.UserDocumentAlertSettingFieldEntities
                                            Where ce.UserDocumentAlertSettingId = alert.UserDocumentAlertSettingId
                                            Select ce

                    Dim alertFields As List(Of UserDocumentAlertSettingFieldEntity) = alertFieldResults.ToList()

                    ' A setting with no field rows is left out. For example, three settings where
                    ' one has no fields produce two DocumentAlert entries.
                    If alerts.Count > 0 AndAlso alertFields.Count > 0 Then
                        alertList.Add(New POCO.iDocMaster.DocumentAlert With {
                            .AlertSetting = alert,
                            .AlertSettingFields = alertFields
                        })
                    End If

                Next
            End Using

            Return alertList
        End Function

        Public Function GetUserById(userId As Integer) As UserEntity
            Using context = New Data.IDocMasterDBContext(_connectionString)
                ' Returns Nothing for an unknown id.
                Dim results = From u In context.UserEntities
                              Where u.Id = userId
                              Select u

                Return results.SingleOrDefault()
            End Using
        End Function

        Public Function GetLastDocAlertDate(countyKey As String) As DateTime?
            Using context = New Data.IDocMasterDBContext(_connectionString)
                Dim results = From ce In context.CountyEntities
                              Where ce.Key = countyKey
                              Select ce.LastDocAlert

                ' Returns Nothing both for an unknown key and for a county with no recorded alert,
                ' so callers cannot tell these two cases apart.
                Dim lastDocAlertDate As DateTime? = results.SingleOrDefault()

                context.SaveChanges()

                Return lastDocAlertDate
            End Using
        End Function

        Public Sub SetLastDocAlertDate(countyKey As String, lastDate As DateTime)
            Dim ce As CountyEntity

            Using context As Data.IDocMasterDBContext = New Data.IDocMasterDBContext(_connectionString)
                Dim results = From c In context.CountyEntities
                              Where c.Key = countyKey
                              Select c

                ' SingleOrDefault throws if the key matches more than one county.
                ce = results.SingleOrDefault()

                ' An unknown key is ignored without error: no county changes, and SaveChanges then
                ' has nothing to write.
                If ce IsNot Nothing Then
                    ce.LastDocAlert = lastDate
                End If

                ' Writes the change tracked on ce. It must run before the Using block disposes the
                ' context, or the new date is lost.
                context.SaveChanges()
            End Using
        End Sub
    End Class
End Namespace
