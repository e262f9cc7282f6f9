Imports DocuProCommon.Entities
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' The recording database's context builds its model from all of its maps on the in-memory store
''' named by SoldaZa's PrimaryConnectionString setting, creates the schema and keeps a document
''' with its instrument row.
''' </summary>
Public Class DocuProDataContextTests

    <Fact>
    Public Sub ContextKeepsADocumentWithItsInstrument()
        Using context As New DocuProDataContext()
            context.Database.CreateIfNotExists()
            Dim instrument = context.InstrumentEntities.Add(New InstrumentEntity With {.Name = "WARRANTY DEED", .Code = "WD", .Active = True})
            context.SaveChanges()
            Dim document As New DocumentEntity With {
                .DocumentNumber = "2024-000123", .DocumentNumberPadded = "2024-000123".PadLeft(20, "0"c),
                .DateRecorded = #2024-03-01 08:30:00#, .Pages = 3, .ReturnToSelectionName = "SMITH TITLE"}
            document.DocumentInstruments.Add(New DocumentInstrumentEntity With {
                .InstrumentId = instrument.InstrumentId, .IsPrimary = True, .Book = "112", .Page = "45"})
            context.DocumentEntities.Add(document)
            context.SaveChanges()
        End Using
        Using context As New DocuProDataContext()
            Dim document = context.DocumentEntities.Include("DocumentInstruments.InstrumentEntity").
                Single(Function(d) d.DocumentNumber = "2024-000123")
            Assert.Equal(#2024-03-01 08:30:00#, document.DateRecorded.Value)
            Assert.Equal("SMITH TITLE", document.ReturnToSelectionName)
            Dim documentInstrument = document.DocumentInstruments.Single()
            Assert.True(documentInstrument.IsPrimary)
            Assert.Equal("45", documentInstrument.Page)
            Assert.Equal("WD", documentInstrument.InstrumentEntity.Code)
        End Using
    End Sub

End Class
