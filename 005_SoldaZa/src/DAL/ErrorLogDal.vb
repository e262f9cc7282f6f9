Imports SoldaZa.Data
Imports System.Data.SqlClient
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities
Namespace DAL

    ''' <summary>
    ''' Data access layer for ErrorLogs
    ''' </summary>
    Public Class ErrorLogDal

        Private ReadOnly _connectionString As String

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Constructor)>
        Public Sub New()
            _connectionString = My.Settings.PrimaryConnectionString
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Constructor)>
        Public Sub New(ByVal connectionString As String)
            _connectionString = connectionString
        End Sub


        ''' <summary>
        ''' Creates a new error log record and put in the database
        ''' </summary>
        ''' <param name="newLog">New Error Log</param>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseInsert)>
        Public Sub AddErrorLog(ByRef newLog As ErrorLogEntity)
            Using context = New DocuProDataContext(_connectionString)
                ' The entity is tracked only by this short-lived context. It is inserted when
                ' SaveChanges runs, and the context is disposed right after.
                context.ErrorLogEntities.Add(newLog)
                context.SaveChanges()
            End Using

        End Sub
        ''' <summary>
        ''' Mark an error log record as email sent
        ''' </summary>
        ''' <param name="errorLogId">Error Log Id</param>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseUpdate)>
        Public Sub LogEmail(ByVal errorLogId As Integer)
            Using context = New DocuProDataContext(_connectionString)
                ' An unknown errorLogId leaves errors as Nothing. Nothing is then written and no
                ' error is raised, so callers cannot tell a missing record from a marked one.
                Dim errors = (From errors_ In context.ErrorLogEntities
                              Where errors_.ErrorLogId = errorLogId).FirstOrDefault
                If errors IsNot Nothing Then
                    ' Calling again for an already-marked record just sets True again.
                    errors.EmailSent = True
                    context.SaveChanges()
                End If
            End Using
        End Sub


    End Class
End Namespace
