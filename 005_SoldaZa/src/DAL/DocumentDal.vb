' Builds the name/value fields of a document API result set from a document's database rows, and
' resolves the current client machine name. The constructors fix the connection string used by
' every loader. _LoadDocumentAPIResultFields creates one list and passes it to each loader in
' turn. Each loader opens its own DocuProDataContext and appends its fields to that shared list,
' so the list ends up ordered by loader call order.
Imports System.Data.Entity
Imports System.Text.RegularExpressions
Imports DocuPro.Enums
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.DocumentAPI.Document
Imports DocuProCommon.DocumentAPI.Payload
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports SoldaZa.Data
Imports SoldaZa.DAL

Namespace DAL

    Partial Public Class DocumentDal

        ''' <summary>
        ''' Retrieve the connection string
        ''' </summary>
        ''' <remarks>defined in app/web.config</remarks>
        Private ReadOnly _connectionString As String

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ErrorProneDefault)>
        Public Sub New()
            ' The parameterless constructor reads the PrimaryConnectionString application setting.
            _connectionString = My.Settings.PrimaryConnectionString
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ErrorProneDefault)>
        Public Sub New(connectionString As String)
            _connectionString = connectionString
        End Sub

#Region "Helper method"

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EnvironmentDependent)>
        Private Function _GetMachineName() As String
            Dim machineName As String
            Try
                ' The CLIENTNAME environment variable is preferred over the local machine name.
                machineName = Environment.GetEnvironmentVariable("CLIENTNAME")
                ' The value "Console" is treated as having no client name, so the code falls back
                ' to the local name.
                If machineName = "Console" Then machineName = ""
            Catch ex As Exception
                machineName = ""
            End Try
            ' This fallback also covers a missing variable or an exception, since both leave
            ' machineName empty.
            If machineName = "" Then machineName = Environment.MachineName
            Return machineName
        End Function


#End Region

#Region "API Helper"
        ''' <summary>
        ''' The scalar document values are only passed through to the document loader; the ids drive
        ''' the database lookups in the other loaders.
        ''' </summary>
        Private Function _LoadDocumentAPIResultFields(consideration As String, documentNumber As String, notes As String, returnAddressLine1 As String,
            numberOfPages As Integer, receiptId As Integer, documentId As Integer, recordDate As DateTime?, documentDate As DateTime?
            ) As List(Of documentSetDocumentField)

            Dim dataFields = New List(Of documentSetDocumentField)

            ' The document fields come first, then fee, party, instrument and legal fields, in
            ' that order.
            _LoadDocumentAPIDocumentFields(consideration, recordDate, documentDate, documentNumber, notes, returnAddressLine1, numberOfPages, dataFields)
            _LoadDocumentAPIFeeFields(receiptId, documentId, dataFields)
            _LoadDocumentAPIPartyFields(documentId, dataFields)
            _LoadDocumentAPIDocumentInstrumentFields(documentId, dataFields)
            _LoadDocumentAPILegalFields(documentId, dataFields)

            Return dataFields
        End Function

        Private Sub _LoadDocumentAPIDocumentInstrumentFields(documentId As Integer, ByRef dataFields As List(Of documentSetDocumentField))
            Using entities = New DocuProDataContext(_connectionString)
                ' The join keeps only document instruments that have a matching instrument row,
                ' and only the primary one is taken.
                Dim match = (From di In entities.DocumentInstrumentEntities Join i In entities.InstrumentEntities On di.InstrumentId Equals i.InstrumentId
                     Where di.DocumentId = documentId And di.IsPrimary).FirstOrDefault()

                If match IsNot Nothing AndAlso match.di IsNot Nothing Then
                    ' The value joins book and page with a pipe, so Book 12 and Page 345 give
                    ' "12|345". If there is no primary match, no BookPage field is added.
                    dataFields.Add(New documentSetDocumentField() With {.name = "BookPage", .instance = 0, .fieldType = "string", .Value = match.di.Book & "|" & match.di.Page})
                End If

            End Using
        End Sub

        Private Sub _LoadDocumentAPIPartyFields(documentId As Integer, ByRef dataFields As List(Of documentSetDocumentField))
            Using entities = New DocuProDataContext(_connectionString)
                ' sq is a query, so each For Each below runs a separate query that keeps the
                ' SortOrder ordering.
                Dim sq = entities.PartyEntities.Where(Function(p) p.DocumentId = documentId).OrderBy(Function(p) p.SortOrder)
                Dim i As Int32
                i = 0
                For Each party As PartyEntity In sq.Where(Function(p) p.PartyType = PartyTypes.Grantor)
                    ' A null party name is sent as an empty string.
                    dataFields.Add(New documentSetDocumentField() With {.name = "Grantor", .instance = i.ToString(), .fieldType = "string", .Value = If(party.PartyName Is Nothing, "", party.PartyName)})
                    i = i + 1
                Next

                ' The counter restarts at zero, so two grantors and one grantee give Grantor
                ' instances 0 and 1 and Grantee instance 0.
                i = 0
                For Each party As PartyEntity In sq.Where(Function(p) p.PartyType = PartyTypes.Grantee)
                    dataFields.Add(New documentSetDocumentField() With {.name = "Grantee", .instance = i.ToString(), .fieldType = "string", .Value = If(party.PartyName Is Nothing, "", party.PartyName)})
                    i = i + 1
                Next

            End Using
        End Sub
#End Region


    End Class
End Namespace
