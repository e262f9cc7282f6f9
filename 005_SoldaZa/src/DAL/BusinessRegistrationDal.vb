' Looks up a document's business registration ID, opening a new data context on a stored
' connection string for each call.
Imports System.Diagnostics.CodeAnalysis
Imports SoldaZa.Data
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities
Namespace DAL

    Public Class BusinessRegistrationDal

        ''' <summary>
        ''' Set once by either constructor and used for every query.
        ''' </summary>
        Private ReadOnly _connectionString As String

        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
        <ExcludeFromCodeCoverage>
        Public Sub New()
            ' The parameterless constructor takes the connection string from application settings.
            _connectionString = My.Settings.PrimaryConnectionString
        End Sub

        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
        <ExcludeFromCodeCoverage>
        Public Sub New(ByVal connectionString As String)
            _connectionString = connectionString
        End Sub

        ''' <summary>
        ''' Gets a Business Registration Id from the database (RECORDSET) given a DocumentId
        ''' </summary>
        Public Function GetBusinessRegistrationIdByDocumentId(ByVal documentId As Integer) As Integer
            Using context = New DocuProDataContext(_connectionString)
                ' SingleOrDefault gives 0 when no registration has this DocumentID and throws when
                ' more than one does.
                Return context.BusinessRegistrationEntities.Where(Function(busRegEntity) busRegEntity.DocumentID = documentId).Select(Function(busRegEntity) busRegEntity.BusinessRegistrationID).SingleOrDefault()
            End Using
        End Function

    End Class
End Namespace
