Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports Processors

''' <summary>
''' A short host of the back end: it does what the recorder's programs do before they call it (the store and its
''' schema, App.config), then runs a few jobs through the processors and prints what came back.
''' Usage: Example.exe [document number] [party name] [registrar name]
''' </summary>
Module Program

    Function Main(args As String()) As Integer
        Dim documentNumber = If(args.Length > 0, args(0), "2026-000123")
        Dim partyName = If(args.Length > 1, args(1), "SMITH, JOHN")
        Dim registrar = If(args.Length > 2, args(2), "Jane Registrar")

        ' The host creates the schema once; the contexts switch EF's initializer off (App.config names the store).
        Using ctx As New SoldaZa.Data.DocuProDataContext()
            ctx.Database.CreateIfNotExists()
        End Using

        ' The processors, built as their callers build them: without a connection string they use SoldaZa's settings.
        Dim utilities As New UtilitiesProcessor()
        Dim documents As New DocumentProcessor()

        ' An option is stored, then read back: as it is, through the registrar on a date (no term history: the
        ' clerk_name option), and through the book label another processor reads.
        utilities.SetOption(New OptionCriteria("clerk_name") With {.OptionValue = registrar})
        utilities.SetOption(New OptionCriteria("book_label") With {.OptionValue = "Volume"})
        Console.WriteLine("Option clerk_name: {0}", utilities.GetGlobalOption("clerk_name"))
        Console.WriteLine("Registrar today: {0}", utilities.GetRegistrarOnDate(Date.Today))
        Console.WriteLine("Book label: {0}", documents.GetBookLabel())

        ' A document with its primary instrument and a grantor and a grantee is added.
        Dim document As New DocumentEntity With {.DocumentNumber = documentNumber, .DocumentNumberPadded = documentNumber, .DepartmentId = 1,
            .ReturnToSelectionName = "", .DateRecorded = Date.Today, .CreateDateTime = Date.Now, .Pages = 1}
        document.DocumentInstruments.Add(New DocumentInstrumentEntity With {.IsPrimary = True, .Book = "12", .Page = "345",
            .InstrumentEntity = New InstrumentEntity With {.Name = "WARRANTY DEED", .Code = "WD"}})
        document.Parties.Add(New PartyEntity With {.PartyName = partyName, .PartyType = PartyTypes.Grantor, .SortOrder = 1})
        document.Parties.Add(New PartyEntity With {.PartyName = "COUNTY OF EXAMPLE", .PartyType = PartyTypes.Grantee, .SortOrder = 1})
        documents.AddDocumentEntity(document)

        ' It is found again by its number through the documents grid's search.
        Dim found = documents.GetDocumentsForDocumentGrids(New DocumentSearchCriteria(Of DocumentsGridDocumentQueryableItem) With {
            .DocumentNumber = documentNumber})
        If found.Count <> 1 Then
            Console.Error.WriteLine("Document {0}: {1} found, 1 expected", documentNumber, found.Count)
            Return 1
        End If
        Dim row = found.Single()
        Console.WriteLine("Document {0} (id {1}): {2}, {3} {4} page {5}, recorded {6:d}", row.DocumentNumber, row.DocumentId, row.InstrumentName,
                          documents.GetBookLabel(), row.Book, row.Page, row.RecordedDate)
        For Each party In row.Parties
            Console.WriteLine("  {0}: {1}", CType(party.PartyType, PartyTypes), party.PartyName)
        Next
        Return If(row.Parties.Any(Function(p) p.PartyName = partyName), 0, 1)
    End Function

End Module
