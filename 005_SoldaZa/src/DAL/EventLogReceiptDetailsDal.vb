' Inserts event log receipt detail rows, opening a fresh data context on the stored connection
' string for each call and saving at once.
Imports SoldaZa.Data
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace DAL
Public Class EventLogReceiptDetailsDal

    ''' <summary>
    ''' Set once by either constructor; the parameterless one reads it from application settings.
    ''' </summary>
    Private ReadOnly _connectionString As String

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Other)>
    Public Sub New()
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Other)>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
    End Sub


    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Database)>
    Public Sub InsertLog(ByRef eventLog As EventLogReceiptDetailsEntity)

        Using context As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' The entity passed in is added and committed in one step, so no other pending changes
            ' ride along.
            context.EventLogReceiptDetailsEntities.Add(eventLog)
            context.SaveChanges()
        End Using

    End Sub


End Class
End Namespace
