Imports System.IO
Imports BitMiracle.LibTiff.Classic
Imports DocuProCommon.Arguments
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports Processors
Imports SoldaZa.DAL
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' The jobs of DataIntegrationProcessor (the data integration wizard) on an in-memory store of its own, with small data
''' and TIFF files made in a temporary folder. The wizard opens its output folder with explorer.exe: a stand-in that
''' does nothing is put first on the PATH.
''' </summary>
Public Class DataIntegrationProcessorTests

    Private Const ConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=DataIntegrationProcessorTests"
    ''' <summary>
    ''' Every file these tests make lives under this folder in the temp directory.
    ''' </summary>
    Private Shared ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "DataIntegrationProcessorTests")
    Private Shared ReadOnly _resourcePath As String = Path.Combine(_root, "resources")
    Private Shared ReadOnly _departmentId As Integer
    Private Shared ReadOnly _instrumentId As Integer

    Shared Sub New()
        ' The whole folder is wiped once per run, so files left by an earlier run cannot swell the
        ' counts the reports give.
        If Directory.Exists(_root) Then Directory.Delete(_root, True)
        Dim bin = Path.Combine(_root, "bin")
        Directory.CreateDirectory(bin)
        ' This writes a shell script named explorer.exe that exits with status 0 at once. The
        ' chmod below makes it executable, and putting its folder first on PATH makes it the first
        ' match.
        File.WriteAllText(Path.Combine(bin, "explorer.exe"), "#!/bin/sh" & vbLf & "exit 0" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(bin, "explorer.exe") & """").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", bin & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        TestStore.Create(New DocuProDataContext(ConnectionString))
        Using ctx As New DocuProDataContext(ConnectionString)
            ' resource_path points at a folder under the root, and images copied by a run land
            ' beneath its images subfolder.
            ctx.OptionEntities.Add(New OptionEntity With {.OptionKey = "resource_path", .OptionValue = _resourcePath})
            Dim department = ctx.DepartmentEntities.Add(New DepartmentEntity With {.DepartmentName = "Recorder"})
            Dim instrument = ctx.InstrumentEntities.Add(New InstrumentEntity With {.Name = "Deed"})
            ctx.SaveChanges()
            ' The keys exist only after SaveChanges. Shared ReadOnly fields can be assigned only
            ' in the shared constructor, which is why they are set here.
            _departmentId = department.DepartmentId
            _instrumentId = instrument.InstrumentId
        End Using
    End Sub

#Region "Helpers"

    ''' <summary>The wizard's choices for a run in a fresh folder (data file data.txt, images\, out\).</summary>
    Private Shared Function _Wizard(name As String, step1 As DataIntegrationWizardStep1Choice, step2 As DataIntegrationWizardStep2Choice) As DataIntegrationWizardData
        ' Each run gets its own folder, emptied first, because _Report expects exactly one
        ' matching output file and a second run's reports would break that.
        Dim folder = Path.Combine(_root, name)
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(Path.Combine(folder, "images"))
        Directory.CreateDirectory(Path.Combine(folder, "out"))
        Dim wizard As New DataIntegrationWizardData With {.Step1Choice = step1, .Step2Choice = step2}
        With wizard.SharedSettings
            .DepartmentId = _departmentId : .DepartmentName = "Recorder" : .InstrumentId = _instrumentId : .InstrumentName = "Deed"
            .DefaultRecordDate = New Date(2026, 3, 5) : .Notes = "converted"
            ' The data file is pipe-delimited with a header line, so its first line is taken as
            ' column names, not data.
            .DataFile = Path.Combine(folder, "data.txt") : .DataFileDelimiter = "|" : .DataFileHasHeaders = True
            ' The format text and its id are set together. The Document-Page form reads "B1-2.tif"
            ' as document B1, page 2.
            .ImagesFolder = Path.Combine(folder, "images") : .ImageNameFormat = "Document-Page" : .ImageNameFormatId = 1
            .OutputFileFolder = Path.Combine(folder, "out")
        End With
        Return wizard
    End Function

    Private Shared Function _Args(validating As Boolean) As DataIntegrationWizardDataArgs
        ' Only IsValidating differs between calls; the three titles are fixed text.
        Return New DataIntegrationWizardDataArgs With {.IsValidating = validating, .BaseTitle = "Base", .SecondaryTitle = "Action", .ConnectionText = "Store"}
    End Function

    ''' <summary>The text of the one output file whose name starts with the prefix.</summary>
    Private Shared Function _Report(wizard As DataIntegrationWizardData, prefix As String) As String
        ' GetFiles matches prefix_*.txt, so Single fails if the run wrote no report with that
        ' prefix, or more than one.
        Return File.ReadAllText(Directory.GetFiles(wizard.SharedSettings.OutputFileFolder, prefix & "_*.txt").Single())
    End Function

    ''' <summary>A TIFF file of blank 8x8 grey pages in the wizard's images folder (or a subfolder of it).</summary>
    Private Shared Function _Tif(wizard As DataIntegrationWizardData, fileName As String, Optional pages As Integer = 1) As String
        Dim fullName = Path.Combine(wizard.SharedSettings.ImagesFolder, fileName)
        ' Creates any subfolder contained in the name, such as sub for sub\A1-1.TIF.
        Directory.CreateDirectory(Path.GetDirectoryName(fullName))
        Using tiff As Tiff = Tiff.Open(fullName, "w")
            For page = 1 To pages
                ' Each page is 8 by 8 pixels, 8 bits, one sample, in one strip of 8 rows.
                ' WriteDirectory ends the page, so the loop builds a multi-page file when pages is
                ' above 1.
                tiff.SetField(TiffTag.IMAGEWIDTH, 8)
                tiff.SetField(TiffTag.IMAGELENGTH, 8)
                tiff.SetField(TiffTag.BITSPERSAMPLE, 8)
                tiff.SetField(TiffTag.SAMPLESPERPIXEL, 1)
                tiff.SetField(TiffTag.PHOTOMETRIC, Photometric.MINISBLACK)
                tiff.SetField(TiffTag.ROWSPERSTRIP, 8)
                For y = 0 To 7
                    tiff.WriteScanline(Enumerable.Repeat(CByte(255), 8).ToArray(), y)
                Next
                tiff.WriteDirectory()
            Next
        End Using
        Return fullName
    End Function

    ''' <summary>A document of the department with a primary instrument and, when given, image rows for the pages.</summary>
    Private Shared Sub _AddDocument(number As String, ParamArray pages As Integer())
        ' The number is left-filled with zeros to 20 characters, so "B1" becomes 18 zeros followed
        ' by "B1". Pages is the count of page numbers given, which is 0 for none.
        Dim document As New DocumentEntity With {.DocumentNumber = number, .DocumentNumberPadded = number.PadLeft(20, "0"c), .DepartmentId = _departmentId,
            .ReturnToSelectionName = "", .DateRecorded = New Date(2026, 2, 3), .Pages = pages.Length}
        document.DocumentInstruments.Add(New DocumentInstrumentEntity With {.IsPrimary = True, .InstrumentId = _instrumentId})
        For Each page In pages
            ' Each page gets a row named number-page.tif in relative path "old", so adding "B1"
            ' with page 1 records that page as already present.
            document.Images.Add(New ImageEntity With {.Filename = $"{number}-{page}.tif", .RelativePath = "old", .PageNumber = page, .ImageTypeId = 1})
        Next
        ' The document, its primary instrument and its image rows are saved through the DAL
        ' together with a creation event log.
        Call New DocumentDal(ConnectionString).AddDocumentEntityWithRelatedEntities(document, New EventLogEntity With {.Title = "Document Created", .ItemType = ItemTypes.Document})
    End Sub

    ''' <summary>The document of the department with the number, with its instruments, images, legals and parties; Nothing when none.</summary>
    Private Shared Function _Document(number As String) As DocumentEntity
        Using ctx As New DocuProDataContext(ConnectionString)
            ' The Include calls load the collections before the context is disposed on return.
            ' SingleOrDefault gives Nothing when no document matches, which the checks for deleted
            ' or unwritten documents rely on.
            Return ctx.DocumentEntities.Include("DocumentInstruments").Include("Images").Include("Legals").Include("Parties").
                SingleOrDefault(Function(d) d.DocumentNumber = number AndAlso d.DepartmentId = _departmentId)
        End Using
    End Function

    Private Shared Function _Field(processor As DataIntegrationProcessor, field As DataIntegrationWizardDocumentProFields, index As Integer) As DataIntegrationWizardMappedField
        ' Takes the field's table, column and type from GetDocumentProField and ties them to the
        ' given column index.
        Return New DataIntegrationWizardMappedField With {.MappedDocumentProField = processor.GetDocumentProField(field), .FieldIndex = index}
    End Function

    ''' <summary>
    ''' The data file's columns: the document number (as the wizard maps it to the document), the grantor and a list of
    ''' lots (a text column the wizard maps to the legal's lot).
    ''' </summary>
    Private Shared Sub _MapNumberGrantorLots(wizard As DataIntegrationWizardData, processor As DataIntegrationProcessor)
        ' Column 0, the document number, and column 2, the lots, are built by hand. Column 2 maps
        ' to Legals.Lot through AlternateText, and a value of "1,2" yields lots 1 and 2.
        wizard.MappedFieldSettings.MappedFields.AddRange({
            New DataIntegrationWizardMappedField With {.FieldIndex = 0, .MappedDocumentProField = New DocumentProField With {
                .Field = DataIntegrationWizardDocumentProFields.DocumentNumber, .TableName = "Documents", .DocumentProFieldName = "DocumentNumber", .PropertyFieldName = "DocumentNumber", .DataType = "varchar", .MaxLength = "50"}},
            _Field(processor, DataIntegrationWizardDocumentProFields.GrantorName, 1),
            New DataIntegrationWizardMappedField With {.FieldIndex = 2, .MappedDocumentProField = New DocumentProField With {
                .Field = DataIntegrationWizardDocumentProFields.AlternateText, .TableName = "Legals", .DocumentProFieldName = "Lot", .PropertyFieldName = "Lot", .DataType = "varchar", .MaxLength = "20"}}})
    End Sub

    ''' <summary>Runs ProcessData for the step-2 choice on the data file's lines (after a header line).</summary>
    Private Shared Function _ProcessData(name As String, step2 As DataIntegrationWizardStep2Choice, ParamArray lines As String()) As DataIntegrationWizardData
        Dim wizard = _Wizard(name, DataIntegrationWizardStep1Choice.DataOnly, step2)
        Dim processor As New DataIntegrationProcessor(ConnectionString, wizard)
        _MapNumberGrantorLots(wizard, processor)
        ' The header line goes first because DataFileHasHeaders is True.
        File.WriteAllLines(wizard.SharedSettings.DataFile, {"Number|Grantor|Lots"}.Concat(lines))
        processor.ProcessData(_Args(False))
        Return wizard
    End Function

#End Region

    ''' <summary>
    ''' The four runs share the store and must go in this order: analyse must find nothing yet, and
    ''' update and delete work on the documents that create made.
    ''' </summary>
    <Fact>
    Public Sub DataFileImportAnalysesCreatesUpdatesAndDeletesDocuments()
        ' Analyse: nothing is written to the database; the reports count the documents not found.
        Dim wizard = _ProcessData("analyse", DataIntegrationWizardStep2Choice.AnalyzeData, "W100|SMITH JOHN|1,2", "W200|ROE RICHARD|")
        ' Neither number exists yet, so both lines count as not found.
        Assert.Contains("Number of documents not found in Document Pro: 2", _Report(wizard, "data_analyze_summary"))
        Assert.Contains("W200", _Report(wizard, "data_analyze_docs_not_found"))
        Assert.Null(_Document("W100"))

        ' Create: a later line of a document adds its party and lots to the document created by the first line, once each.
        wizard = _ProcessData("create", DataIntegrationWizardStep2Choice.CreateNewDocument, "W100|SMITH JOHN|1,2", "W100|DOE JANE|3,4", "W200|ROE RICHARD|")
        ' The three lines carry two distinct numbers, W100 and W200, so two documents are created;
        ' W100's second line adds to its first.
        Assert.Contains("Number of documents created: 2", _Report(wizard, "data_create_summary"))
        Dim created = _Document("W100")
        Assert.Equal({"DOE JANE", "SMITH JOHN"}, created.Parties.Select(Function(p) p.PartyName).OrderBy(Function(n) n))
        ' Every party comes from the GrantorName column, so each one has the Grantor party type.
        Assert.All(created.Parties, Sub(p) Assert.Equal(CType(PartyTypes.Grantor, Integer), p.PartyType.Value))
        Assert.Equal({"1", "2", "3", "4"}, created.Legals.Select(Function(l) l.Lot).OrderBy(Function(l) l))
        Assert.Equal(_instrumentId, created.DocumentInstruments.Single(Function(di) di.IsPrimary).InstrumentId)

        ' Update: the existing document gets the line's party and lot.
        wizard = _ProcessData("update", DataIntegrationWizardStep2Choice.UpdateExistingDocument, "W100|ROE NEW|5")
        Assert.Contains("Number of documents updated: 1", _Report(wizard, "data_update_summary"))
        Dim updated = _Document("W100")
        Assert.Contains("ROE NEW", updated.Parties.Select(Function(p) p.PartyName))
        Assert.Contains("5", updated.Legals.Select(Function(l) l.Lot))

        ' Delete: the document goes, and the event log names its primary instrument.
        wizard = _ProcessData("delete", DataIntegrationWizardStep2Choice.DeleteDocuments, "W200|ROE RICHARD|")
        Assert.Contains("Number of documents deleted: 1", _Report(wizard, "data_delete_summary"))
        Assert.Null(_Document("W200"))
        Using ctx As New DocuProDataContext(ConnectionString)
            ' The deletion event's details hold the number followed by the primary instrument in
            ' brackets, "W200 [Deed]".
            Assert.Contains(ctx.EventLogEntities.Where(Function(e) e.Title = "Document Deleted").Select(Function(e) e.Details).ToList(), Function(d) d.Contains("W200 [Deed]"))
        End Using
    End Sub

    <Fact>
    Public Sub DataAndImagesCreateDocumentsWithTheirMappedImages()
        Dim wizard = _Wizard("dataimages", DataIntegrationWizardStep1Choice.ImagesAndData, DataIntegrationWizardStep2Choice.CreateNewFromDataAndImages)
        Dim processor As New DataIntegrationProcessor(ConnectionString, wizard)
        _MapNumberGrantorLots(wizard, processor)
        ' Column 3 holds the full path of a page image, mapped as ImagePath.
        wizard.MappedFieldSettings.MappedFields.Add(_Field(processor, DataIntegrationWizardDocumentProFields.ImagePath, 3))
        Dim image = _Tif(wizard, "X300-1.tif")
        ' X301's image column is empty. It still becomes a document, but it is listed among
        ' documents with no images in the source.
        File.WriteAllLines(wizard.SharedSettings.DataFile, {"Number|Grantor|Lots|Image", $"X300|SMITH JOHN|1|{image}", "X301|ROE RICHARD|2|"})

        processor.ProcessDataAndImages(_Args(False))

        Assert.Contains("Number of documents (that were added) with images mapped and added: 1", _Report(wizard, "data_and_images_create_summary"))
        Assert.Contains("X301", _Report(wizard, "data_and_images_create_docs_with_no_images_in_source"))
        Dim document = _Document("X300")
        Dim row = document.Images.Single()
        ' The stored row keeps the source file name and page 1, and the file itself is copied
        ' under resource_path\images\RelativePath.
        Assert.Equal({"X300-1.tif", "1"}, {row.Filename, CStr(row.PageNumber)})
        Assert.True(File.Exists(Path.Combine(_resourcePath, "images", row.RelativePath, "X300-1.tif")))
        Assert.NotNull(_Document("X301"))
    End Sub

    <Fact>
    Public Sub AnalyzeImagesReportsTheImageFolder()
        ' A1 exists with no image rows.
        _AddDocument("A1")
        Dim wizard = _Wizard("analyseimages", DataIntegrationWizardStep1Choice.ImagesOnly, DataIntegrationWizardStep2Choice.AnalyzeImagesOnly)
        _Tif(wizard, "A1-1.TIF", 2)
        _Tif(wizard, "A1-2.tiff")
        _Tif(wizard, Path.Combine("sub", "A1-1.TIF"))
        _Tif(wizard, "Q9-1.tif")
        _Tif(wizard, "Q9-3.tif")
        _Tif(wizard, "bad.tif")
        File.WriteAllText(Path.Combine(wizard.SharedSettings.ImagesFolder, "notes.txt"), "x")

        Call New DataIntegrationProcessor(ConnectionString, wizard).AnalyzeImages(wizard.SharedSettings.ImagesFolder, _Args(False))

        ' Six .tif files are counted: .TIF, .tiff and the copy in sub all count, and notes.txt is
        ' ignored. A1-1.TIF is the one multi-page file. bad.tif has no page part, so it is
        ' invalid. A1 is found and Q9 is not. Q9 page 3 lacks page 2, so it is non-sequential.
        ' A1-1.TIF sits in both folders, giving one duplicate with two instances.
        Dim summary = _Report(wizard, "images_analyze_summary")
        Assert.Contains("Number of .tif files in source directory (including subdirectories): 6", summary)
        Assert.Contains("Number of multi-page .tif files in source directory (including subdirectories): 1", summary)
        Assert.Contains("Number of .tif files with invalid file formats: 1", summary)
        Assert.Contains("Number of documents found in Document Pro: 1", summary)
        Assert.Contains("Number of documents not found in Document Pro: 1", summary)
        Assert.Contains("Number of images classified as non-sequential (missing at least one previous page): 1", summary)
        Assert.Contains("Number of images duplicated in the source location: 1", summary)
        Assert.Contains("Number of documents found in Document Pro: 1" & Environment.NewLine & Environment.NewLine & "A1", _Report(wizard, "images_analyze_docs_found_in_document_pro"))
        Assert.Contains("Q9" & Environment.NewLine & "  Page 3", _Report(wizard, "images_analyze_non_sequential_pages"))
        Assert.Contains("A1-1.TIF: 2 instances", _Report(wizard, "images_analyze_duplicate_source_files"))

        ' Document.page names: a name with fewer than two periods is invalid, not a page of the file before it.
        wizard = _Wizard("analyseimagesperiods", DataIntegrationWizardStep1Choice.ImagesOnly, DataIntegrationWizardStep2Choice.AnalyzeImagesOnly)
        wizard.SharedSettings.ImageNameFormat = "Document.Page" : wizard.SharedSettings.ImageNameFormatId = 2
        _Tif(wizard, "A1.1.tif")
        _Tif(wizard, "nopage.tif")
        ' Only "nopage.tif" is invalid; "A1.1.tif" is read as document A1, page 1.
        Call New DataIntegrationProcessor(ConnectionString, wizard).AnalyzeImages(wizard.SharedSettings.ImagesFolder, _Args(False))
        Assert.Contains("Number of .tif files with invalid file formats: 1", _Report(wizard, "images_analyze_summary"))
        Assert.Contains("nopage.tif", _Report(wizard, "images_analyze_invalid_file_formats"))
    End Sub

    ''' <summary>
    ''' Validation runs only: adding an image (ImageDal.AddImageEntityAndIncrementDocumentPages) writes and then reads in one
    ''' transaction, which hangs on the in-memory store.
    ''' </summary>
    <Fact>
    Public Sub ImagesOnlyAttachToExistingTakesTheMissingPagesOnce()
        ' B1 starts with one image row, for page 1.
        _AddDocument("B1", 1)
        Dim wizard = _Wizard("attach", DataIntegrationWizardStep1Choice.ImagesOnly, DataIntegrationWizardStep2Choice.AttachToExistingDocumentsImagesOnly)
        For Each name In {"B1-1.tif", "B1-2.tif", "B1-2.tiff", "B1-3.tif", "C1-1.tif"}
            _Tif(wizard, name)
        Next

        Call New DataIntegrationProcessor(ConnectionString, wizard).ValidateImagesOnlyAttachToExisting(_Args(True))

        Dim summary = _Report(wizard, "images_attach_validate_summary")
        ' Of the five files, B1-1.tif is already stored, B1-2.tiff repeats page 2 and C1-1.tif has
        ' no document. That leaves B1 pages 2 and 3 to add.
        Assert.Contains("Number of images that would be added: 2", summary)
        Assert.Contains("Number of documents not found in Document Pro: 1", summary)
        Assert.Contains("Number of images duplicated in source: 1", summary)
        Assert.Contains("B1 - Page 2" & Environment.NewLine & "B1 - Page 3", _Report(wizard, "images_attach_validate_images_added"))
        Dim notAdded = _Report(wizard, "images_attach_validate_images_not_added")
        Assert.Contains("Number of images that already exist in Document Pro: 1", notAdded)
        Assert.Contains("B1-2.tiff", notAdded)
        ' Only the file of the unknown document has no matching document, not the pages of B1 being added.
        Assert.Contains("no matching document in Document Pro: 1" & Environment.NewLine & Environment.NewLine & "  " & Path.Combine(wizard.SharedSettings.ImagesFolder, "C1-1.tif") & Environment.NewLine & Environment.NewLine, notAdded)
        ' Validation writes nothing, so B1 still has only its page 1 row.
        Assert.Single(_Document("B1").Images)
    End Sub

    ''' <summary>Validation run only (see above).</summary>
    <Fact>
    Public Sub ImagesOnlyCreateNewTakesDocumentsFromPageOne()
        ' E3 exists already, so E3-1.tif cannot create it.
        _AddDocument("E3", 1)
        Dim wizard = _Wizard("createimages", DataIntegrationWizardStep1Choice.ImagesOnly, DataIntegrationWizardStep2Choice.Create)
        For Each name In {"E1-1.tif", "E1-2.tif", "E2-2.tif", "E3-1.tif", "E4.tif"}
            _Tif(wizard, name)
        Next

        ' This validation takes the three titles directly instead of an args object.
        Call New DataIntegrationProcessor(ConnectionString, wizard).ValidateImagesOnlyCreateNew("Base", "Action", "Store")

        Dim summary = _Report(wizard, "images_create_validate_summary")
        ' Only E1 both has page 1 and is new. E2 starts at page 2, E3 exists, and E4.tif has no
        ' page part, which makes it an invalid format.
        Assert.Contains("Number of documents that would be created: 1", summary)
        Assert.Contains("Number of .tif files with invalid file formats: 1", summary)
        Assert.Contains("E1" & Environment.NewLine & "  Page 1" & Environment.NewLine & "  Page 2", _Report(wizard, "images_create_validate_docs_created"))
        Dim notCreated = _Report(wizard, "images_create_validate_docs_not_created")
        Assert.Contains("Number of documents that already exist: 1" & Environment.NewLine & Environment.NewLine & "  E3", notCreated)
        Assert.Contains("due to missing page 1: 1" & Environment.NewLine & Environment.NewLine & "  E2", notCreated)
        Assert.Contains("  E4.tif", notCreated)
        Assert.Contains("E2 (document would not be created)" & Environment.NewLine & "  Page 2", _Report(wizard, "images_create_validate_non_sequential_pages"))
        Assert.Null(_Document("E1"))
    End Sub

    <Fact>
    Public Sub GetDocumentProFieldGivesTheFieldsColumnAndType()
        Dim processor As New DataIntegrationProcessor(ConnectionString, _Wizard("fields", DataIntegrationWizardStep1Choice.DataOnly, DataIntegrationWizardStep2Choice.Analyze))
        ' Township maps to column Twp of Legals with property Township, a varchar of at most 10.
        Dim township = processor.GetDocumentProField(DataIntegrationWizardDocumentProFields.Township)
        Assert.Equal({"Legals", "Twp", "Township", "varchar", "10"}, {township.TableName, township.DocumentProFieldName, township.PropertyFieldName, township.DataType, township.MaxLength})
        Dim book = processor.GetDocumentProField(DataIntegrationWizardDocumentProFields.Book)
        ' Book has an empty table name and "n/a" as its maximum length.
        Assert.Equal({"", "varchar", "n/a"}, {book.TableName, book.DataType, book.MaxLength})
    End Sub

    <Fact>
    Public Sub GetFormattedReviewTextShowsTheRunsSettings()
        Dim images = _Wizard("review", DataIntegrationWizardStep1Choice.ImagesOnly, DataIntegrationWizardStep2Choice.AttachToExistingDocumentsImagesOnly)
        ' The last argument is False here and True in the data run, and only the True run shows
        ' the processing start time line.
        Dim text = New DataIntegrationProcessor(ConnectionString, images).GetFormattedReviewText("Images", "Attach", "Store", False)
        Assert.Contains("<b>Images Folder:</b> " & images.SharedSettings.ImagesFolder & "<br>", text)
        Assert.Contains("<b>Department:</b> Recorder<br>", text)
        ' An images-only run leaves out the data file and instrument lines, and the data run
        ' leaves out the images folder.
        Assert.DoesNotContain("Data File:", text)
        Assert.DoesNotContain("Instrument:", text)
        Assert.DoesNotContain("Processing Start Time:", text)

        ' Reuses the folder name "review". _Wizard deletes and recreates that folder, which does
        ' no harm because the first text is already built.
        Dim data = _Wizard("review", DataIntegrationWizardStep1Choice.DataOnly, DataIntegrationWizardStep2Choice.CreateNewDocument)
        text = New DataIntegrationProcessor(ConnectionString, data).GetFormattedReviewText("Data", "Create", "Store", True)
        Assert.Contains("<b>Data File:</b> " & data.SharedSettings.DataFile & "<br>", text)
        Assert.Contains("<b>Instrument:</b> Deed<br>", text)
        Assert.Contains("<b>Default Record Date:</b> " & New Date(2026, 3, 5).ToShortDateString() & "<br>", text)
        Assert.Contains("Processing Start Time:", text)
        Assert.DoesNotContain("Images Folder:", text)
    End Sub

    <Fact>
    Public Sub WriteEventLogWritesUnderTheWizardsSource()
        Dim logFolder = Path.Combine(_root, "eventlog")
        Dim previous = Environment.GetEnvironmentVariable("MONO_EVENTLOG_TYPE")
        ' With MONO_EVENTLOG_TYPE set to local: plus a folder, Mono's EventLog keeps entries as
        ' files there. The previous value is restored in Finally, so later tests see the old
        ' setting.
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & logFolder)
        Try
            Call New DataIntegrationProcessor(ConnectionString, _Wizard("log", DataIntegrationWizardStep1Choice.DataOnly, DataIntegrationWizardStep2Choice.Analyze)).
                WriteEventLog("Import finished", EventLogEntryType.Warning)
            ' Single holds because the folder sits under the root, which is wiped at start, and
            ' only this test writes there.
            Dim entry = New EventLog("Application").Entries.Cast(Of EventLogEntry)().Single()
            Assert.Equal({"Data Integration Wizard", "Import finished", "Warning"}, {entry.Source, entry.Message, entry.EntryType.ToString()})
        Finally
            Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", previous)
        End Try
    End Sub

End Class
