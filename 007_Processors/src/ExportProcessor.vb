' Builds grantor/grantee export rows for a set of documents. It loads the document rows first,
' then the grantor parties and the grantee parties for the ids found, and joins each party to its
' document row to make one export row per party. The export and party data access objects are
' created lazily on first use. They use the stored connection string when it is not blank,
' otherwise their default constructors.
Option Strict On

Imports DocuProCommon.Entities
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.EventArguments
Imports DocuProCommon.Criteria
Imports DocuProCommon.POCO
Imports SoldaZa.DAL
Imports IxroliaAtalasoft.DotImage.PdfConversion.SdkProxy

Public Class ExportProcessor
#Region "Fields"

    ' Private connection string to access the database
    Private ReadOnly _connectionString As String

    'Data access layer objects
    Private _exportDal As Lazy(Of ExportDal)
    Private _partyDal As Lazy(Of PartyDal)

#End Region


#Region "Constructors"

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotNeeded)>
    Public Sub New()
        _InitializeDals()
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotNeeded)>
    Public Sub New(connectionString As String)
        ' The string must be stored before _InitializeDals, because the lazy factories read
        ' _connectionString when a DAL is first used, not when it is set up.
        _connectionString = connectionString
        _InitializeDals()
    End Sub

#End Region

#Region "Methods"

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotNeeded)>
    Private Sub _InitializeDals()
        ' Nothing is constructed here; each DAL is built by its factory on the first access to
        ' .Value, so a processor that is never used opens no data access object.
        _exportDal = New Lazy(Of ExportDal)(Function() _LoadExportDal())
        _partyDal = New Lazy(Of PartyDal)(Function() _LoadPartyDal())
    End Sub

#End Region

#Region "Export DAl"
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotNeeded)>
    Private Function _LoadExportDal() As ExportDal
        Return If(String.IsNullOrWhiteSpace(_connectionString),
                  New ExportDal(),
                  New ExportDal(_connectionString))
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotNeeded)>
    Private Function _LoadPartyDal() As PartyDal
        Return If(String.IsNullOrWhiteSpace(_connectionString),
                  New PartyDal(),
                  New PartyDal(_connectionString))
    End Function

    Public Function GetDataForGrantorGranteeCSVExport(documentIds As List(Of Integer)) As List(Of GrantorGranteeExport)

        Dim finalResult As New List(Of GrantorGranteeExport)

        Dim result = _exportDal.Value.GetDataForGrantorGranteeCSVExport(documentIds)

        ' The incoming list is replaced by the ids the export query actually returned, so parties
        ' are only fetched for documents that produced a row.
        documentIds = (From item In result
                       Select CType(item.DocumentId, Integer)).ToList()


        Dim partyResults As List(Of Party)

        ' Get all the grantor
        Dim partyCriteria As New PartyCriteria
        With partyCriteria
            .PartyType = PartyTypes.Grantor
            .DocumentIds = documentIds
            .ExcludePrimary = False
            .OnlyPrimary = False
        End With
        partyResults = _partyDal.Value.GetPartiesByDocumentId(partyCriteria)

        ' Add all the grantors to the final list
        For Each party In partyResults
            'need to find the document in result so the record date time added will be used by the linq
            Dim localParty = party

            ' SingleOrDefault gives Nothing when no row matches, and the party is then skipped. It
            ' throws if the result holds two rows with the same DocumentId.
            Dim document = (From item In result
                            Where item.DocumentId = localParty.DocumentId).SingleOrDefault()

            If document IsNot Nothing Then
                Dim newExportEntry = New GrantorGranteeExport

                newExportEntry.DocumentId = document.DocumentId
                newExportEntry.DocumentNumber = document.DocumentNumber
                newExportEntry.InstrumentName = document.InstrumentName
                newExportEntry.RecordDateTime = document.RecordDateTime
                newExportEntry.PartyName = party.PartyName
                newExportEntry.PartyType = PartyTypes.Grantor.ToString()

                finalResult.Add(newExportEntry)
            End If

        Next


        ' The same criteria object is reused, keeping the narrowed ids and primary flags, so only
        ' the party type differs between the two queries.
        partyCriteria.PartyType = PartyTypes.Grantee
        partyResults = _partyDal.Value.GetPartiesByDocumentId(partyCriteria)

        ' Add all the grantee to the final list
        For Each party In partyResults
            'need to find the document in result so the record date time added will be used by the linq
            Dim localParty = party

            Dim document = (From item In result
                            Where item.DocumentId = localParty.DocumentId).SingleOrDefault()

            If document IsNot Nothing Then
                Dim newExportEntry = New GrantorGranteeExport

                newExportEntry.DocumentId = document.DocumentId
                newExportEntry.DocumentNumber = document.DocumentNumber
                newExportEntry.InstrumentName = document.InstrumentName
                newExportEntry.RecordDateTime = document.RecordDateTime
                newExportEntry.PartyName = party.PartyName
                newExportEntry.PartyType = PartyTypes.Grantee.ToString()

                finalResult.Add(newExportEntry)
            End If

        Next

        ' Rows are sorted by document number, then by record date, and each row must have a
        ' RecordDateTime because .Value is read. OrderBy is stable, so rows that share a number
        ' and date keep their insertion order with grantors first. For example, rows for document
        ' 1001 list its grantors before its grantees.
        Return finalResult.OrderBy(Function(item) item.DocumentNumber).ThenBy(Function(item) item.RecordDateTime.Value).ToList()

    End Function

#End Region

End Class
