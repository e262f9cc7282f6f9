Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports DocuProCommon.Constants
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Core.Extensions
Imports DocuProCommon.POCO
Imports DocuProCommon.Entities
Imports DocuProCommon.SharedEnums
Imports Processors.Queries

Partial Public Class DataIntegrationProcessor

#Region "Methods"
    ''' <summary>
    ''' Checks to see if the specified line block already exists in the batch file. As the batch file is processed, this method keeps the lines results collection updated to prevent duplicates from being entered
    ''' </summary>
    ''' <param name="results">Holds the results of the current batch file read</param>
    ''' <param name="line">The current block to look for</param>
    ''' <remarks></remarks>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DisplayCodeNotApplicable Or ExcludeFromCodeCoverageReasons.Other)>
    Private Sub _CheckForDuplicateLine(ByRef results As DocuProCommon.POCO.DataIntegrationWorkerReadFileResults, ByVal line As String)
        ' The first sighting of a line goes into Lines. Each later sighting bumps its
        ' DuplicateLines count, so a line seen three times ends with IntegerValue 2.
        If results.Lines.Contains(line) Then
            ' SingleOrDefault throws if two entries share a line. This method keeps at most one
            ' per line by adding only when none is found.
            Dim dupLine As DocuProCommon.POCO.StringIntegerContainer = results.DuplicateLines.SingleOrDefault(Function(i) i.StringValue = line)
            If dupLine Is Nothing Then
                results.DuplicateLines.Add(New DocuProCommon.POCO.StringIntegerContainer With {
                                           .StringValue = line,
                                           .IntegerValue = 1
                                           })
            Else
                dupLine.IntegerValue += 1
            End If
        Else
            results.Lines.Add(line)
        End If
    End Sub


    ''' <summary>
    ''' Converts the Legal object into Legal entities
    ''' </summary>
    ''' <param name="legal">Legal to convert</param>
    ''' <returns>IList(Of LegalEntity)</returns>
    Private Function _ConvertLegalToEntities(ByVal legal As DocuProCommon.POCO.DataIntegrationWizard.Legal) As List(Of DocuProCommon.Entities.LegalEntity)
        Dim legalList As New List(Of DocuProCommon.Entities.LegalEntity)
        ' Each lot gets the next sort order in sequence, so SortOrder 3 with lots "1,2,5" yields
        ' 3, 4 and 5. With no SortOrder the count starts at 1.
        Dim sortOrder As Integer = If(legal.SortOrder.HasValue, legal.SortOrder.Value, 1)

        '================================================================================
        ' looping through block/lot information
        '================================================================================
        If Not String.IsNullOrWhiteSpace(legal.Lot) Then
            ' Each comma-separated piece becomes its own entity, with every other legal field
            ' copied unchanged.
            Dim lots As List(Of String) = legal.Lot.Split(",").ToList
            For Each lot As String In lots
                Dim legalEntity As New DocuProCommon.Entities.LegalEntity With {
                    .Block = legal.Block,
                    .Lot = lot,
                    .Township = legal.Township,
                    .Section = legal.Section,
                    .Range = legal.Range,
                    .Notes = legal.Notes,
                    .SortOrder = sortOrder,
                    .AbstractNumber = legal.AbstractNumber,
                    .SurveyName = legal.SurveyName,
                    .Custom1 = legal.Custom1,
                    .Custom2 = legal.Custom2,
                    .Custom3 = legal.Custom3,
                    .SubdivisionId = legal.SubdivisionId,
                    .CityId = legal.CityId,
                    .DocumentId = legal.DocumentId
                }

                ' legal descriptions are only added by tiff processing
                If Not String.IsNullOrWhiteSpace(legal.QuarterSection) AndAlso Not String.IsNullOrWhiteSpace(legal.SixteenthSection) Then
                    ' Legal and LegalCompare are copied only when both QuarterSection and
                    ' SixteenthSection are non-blank. Those two are set in _IterateMappedFields,
                    ' so it must run before this conversion.
                    legalEntity.Legal = legal.Legal
                    legalEntity.LegalCompare = legal.LegalCompare
                End If

                legalList.Add(legalEntity)
                sortOrder += 1
            Next
        Else
            ' Without a lot, exactly one entity is produced, carrying the blank or null Lot as it
            ' is.
            Dim legalEntity As New DocuProCommon.Entities.LegalEntity() With
            {
                .Block = legal.Block,
                .Lot = legal.Lot,
                .Township = legal.Township,
                .Section = legal.Section,
                .Range = legal.Range,
                .Notes = legal.Notes,
                .SortOrder = sortOrder,
                .AbstractNumber = legal.AbstractNumber,
                .SurveyName = legal.SurveyName,
                .Custom1 = legal.Custom1,
                .Custom2 = legal.Custom2,
                .Custom3 = legal.Custom3,
                .SubdivisionId = legal.SubdivisionId,
                .CityId = legal.CityId,
                .DocumentId = legal.DocumentId
            }

            ' legal descriptions are only added by tiff processing
            If Not String.IsNullOrWhiteSpace(legal.QuarterSection) AndAlso Not String.IsNullOrWhiteSpace(legal.SixteenthSection) Then
                legalEntity.Legal = legal.Legal
                legalEntity.LegalCompare = legal.LegalCompare
            End If

            legalList.Add(legalEntity)
        End If

        Return legalList
    End Function

    ''' <summary>
    ''' Retrieves the DocumentPro field name that will be used as a header in the 0110 line block
    ''' </summary>
    ''' <param name="field"></param>
    ''' <returns>String</returns>
    Private Function _GetDocumentProFieldName(ByVal field As DataIntegrationWizardDocumentProFields) As String
        ' Fields not listed, for example SortOrder or ImagePath, get an empty header.
        Dim fieldName As String = String.Empty

        Select Case field
            ' These headers are the enum member names themselves, so renaming a member changes the
            ' header text.
            Case DataIntegrationWizardDocumentProFields.ClerkFileNumber, DataIntegrationWizardDocumentProFields.DocketNumber, DataIntegrationWizardDocumentProFields.DocketPage, DataIntegrationWizardDocumentProFields.InstrumentTypeCode, DataIntegrationWizardDocumentProFields.DateRecorded, DataIntegrationWizardDocumentProFields.AlternateText, DataIntegrationWizardDocumentProFields.DocumentNumber, DataIntegrationWizardDocumentProFields.ConsecutiveNumber, DataIntegrationWizardDocumentProFields.RecordNumber, DataIntegrationWizardDocumentProFields.VolumeType, DataIntegrationWizardDocumentProFields.VolumeNumber, DataIntegrationWizardDocumentProFields.PageNumber, DataIntegrationWizardDocumentProFields.SuitNumber
                fieldName = field.ToString
            Case DataIntegrationWizardDocumentProFields.Township
                fieldName = "Twp"
            Case DataIntegrationWizardDocumentProFields.Range
                fieldName = "Rge"
            Case DataIntegrationWizardDocumentProFields.Section
                fieldName = "Sec"
            Case DataIntegrationWizardDocumentProFields.Notes
                fieldName = "Notes"
            Case DataIntegrationWizardDocumentProFields.CityName
                fieldName = "CityName"
            Case DataIntegrationWizardDocumentProFields.GrantorName, DataIntegrationWizardDocumentProFields.GranteeName
                fieldName = "PartyName"
            Case DataIntegrationWizardDocumentProFields.InstrumentType
                fieldName = "Name"
            Case DataIntegrationWizardDocumentProFields.SubdivisionName
                fieldName = "SubdivisionName"
        End Select

        Return fieldName
    End Function

    ''' <summary>
    ''' Retrieves the DocumentPro tablename that the field belongs to
    ''' </summary>
    ''' <param name="field">The field to evaluate</param>
    ''' <returns>String</returns>
    Private Function _GetDocumentProTableNameForField(ByVal field As DataIntegrationWizardDocumentProFields) As String
        Select Case field
            Case DataIntegrationWizardDocumentProFields.ClerkFileNumber, DataIntegrationWizardDocumentProFields.DateRecorded, DataIntegrationWizardDocumentProFields.SuitNumber
                Return "Documents"
            Case DataIntegrationWizardDocumentProFields.DocketNumber, DataIntegrationWizardDocumentProFields.DocketPage, DataIntegrationWizardDocumentProFields.InstrumentTypeCode
                Return "DocInstruments"
            Case DataIntegrationWizardDocumentProFields.Section, DataIntegrationWizardDocumentProFields.Township, DataIntegrationWizardDocumentProFields.Range, DataIntegrationWizardDocumentProFields.AlternateText, DataIntegrationWizardDocumentProFields.DocumentNumber, DataIntegrationWizardDocumentProFields.Notes, DataIntegrationWizardDocumentProFields.ConsecutiveNumber, DataIntegrationWizardDocumentProFields.RecordNumber, DataIntegrationWizardDocumentProFields.VolumeType, DataIntegrationWizardDocumentProFields.VolumeNumber, DataIntegrationWizardDocumentProFields.PageNumber
                Return "Legals"
            Case DataIntegrationWizardDocumentProFields.CityName
                Return "Cities"
            Case DataIntegrationWizardDocumentProFields.GrantorName, DataIntegrationWizardDocumentProFields.GranteeName
                Return "Parties"
            Case DataIntegrationWizardDocumentProFields.InstrumentType
                Return "Instruments"
            Case DataIntegrationWizardDocumentProFields.SubdivisionName
                Return "Subdivisions"
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Retrieves the object type for the specified mapped field
    ''' </summary>
    ''' <param name="mappedField"></param>
    ''' <returns>System.Type</returns>
    Private Function _GetObjectType(ByVal documentEntity As DocuProCommon.Entities.DocumentEntity, ByVal docInstrument As DocuProCommon.Entities.DocumentInstrumentEntity, ByVal mappedField As DocuProCommon.POCO.DataIntegrationWizardMappedField) As System.Type
        ' Table names are compared ignoring case. The names returned by
        ' _GetDocumentProTableNameForField are mixed case.
        If mappedField.MappedDocumentProField.TableName.Equals("documents", StringComparison.OrdinalIgnoreCase) Then
            Return documentEntity.GetType
        ElseIf mappedField.MappedDocumentProField.TableName.Equals("docinstruments", StringComparison.OrdinalIgnoreCase) OrElse mappedField.MappedDocumentProField.TableName.Equals("instruments", StringComparison.OrdinalIgnoreCase) Then
            Return docInstrument.GetType
        ElseIf mappedField.MappedDocumentProField.TableName.Equals("legals", StringComparison.OrdinalIgnoreCase) OrElse mappedField.MappedDocumentProField.TableName.Equals("cities", StringComparison.OrdinalIgnoreCase) OrElse mappedField.MappedDocumentProField.TableName.Equals("subdivisions", StringComparison.OrdinalIgnoreCase) Then
            Dim legal As New DocuProCommon.POCO.DataIntegrationWizard.Legal
            Return legal.GetType
        ElseIf mappedField.MappedDocumentProField.TableName.Equals("parties", StringComparison.OrdinalIgnoreCase) Then
            If mappedField.MappedDocumentProField.Field = DataIntegrationWizardDocumentProFields.GrantorName Then
                ' The PartyType set here stays on a throwaway instance. Grantor and grantee both
                ' return the PartyEntity type, so the caller cannot tell them apart from this
                ' result.
                Dim grantor As New DocuProCommon.Entities.PartyEntity With {.PartyType = 1}
                Return grantor.GetType
            ElseIf mappedField.MappedDocumentProField.Field = DataIntegrationWizardDocumentProFields.GranteeName Then
                Dim grantor As New DocuProCommon.Entities.PartyEntity With {.PartyType = 2}
                Return grantor.GetType
            End If
        End If

        ' Nothing marks fields outside the entity tables, such as SortOrder, QuarterSection,
        ' SixteenthSection and ImagePath. It also covers a Parties field other than grantor or
        ' grantee.
        Return Nothing
    End Function

    ''' <summary>
    ''' Retrieves the name of the class property based upon the specified DocumentPro field
    ''' </summary>
    ''' <param name="field">The field to evaluate</param>
    ''' <returns>String</returns>
    Private Function _GetPropertyFieldName(ByVal field As DataIntegrationWizardDocumentProFields) As String
        Dim fieldName As String = String.Empty

        Select Case field
            Case DataIntegrationWizardDocumentProFields.DateRecorded
                fieldName = "DateRecorded"
            Case DataIntegrationWizardDocumentProFields.ClerkFileNumber
                fieldName = "DocumentNumber"
            ' ClerkFileNumber fills the document's DocumentNumber property. The DocumentNumber
            ' field keeps its own name on the legal object.
            Case DataIntegrationWizardDocumentProFields.DocketNumber, DataIntegrationWizardDocumentProFields.DocketPage, DataIntegrationWizardDocumentProFields.InstrumentTypeCode, DataIntegrationWizardDocumentProFields.Section, DataIntegrationWizardDocumentProFields.Township, DataIntegrationWizardDocumentProFields.Range, DataIntegrationWizardDocumentProFields.AlternateText, DataIntegrationWizardDocumentProFields.DocumentNumber, DataIntegrationWizardDocumentProFields.ConsecutiveNumber, DataIntegrationWizardDocumentProFields.RecordNumber, DataIntegrationWizardDocumentProFields.VolumeType, DataIntegrationWizardDocumentProFields.VolumeNumber, DataIntegrationWizardDocumentProFields.PageNumber, DataIntegrationWizardDocumentProFields.SuitNumber
                fieldName = field.ToString
            Case DataIntegrationWizardDocumentProFields.Notes
                fieldName = "Notes"
            Case DataIntegrationWizardDocumentProFields.CityName
                fieldName = "CityName"
            Case DataIntegrationWizardDocumentProFields.GrantorName, DataIntegrationWizardDocumentProFields.GranteeName
                fieldName = "PartyName"
            Case DataIntegrationWizardDocumentProFields.InstrumentType
                fieldName = "Name"
            Case DataIntegrationWizardDocumentProFields.SubdivisionName
                ' The header is "SubdivisionName", but the property it fills is "Name".
                fieldName = "Name"
        End Select

        Return fieldName
    End Function

    ''' <summary>
    ''' Iterates over mapped fields and inserts values into entities
    ''' </summary>
    ''' <param name="lineParts">Holds the individual line block parts</param>
    ''' <param name="documentEntity">Will hold the populated document entity for the document being processed, if applicable</param>
    ''' <param name="docInstrument">Will hold the populated doc instrument entity for the document being processed, if applicable</param>
    ''' <param name="legal">Will hold the populated legal object, if applicable</param>
    ''' <param name="grantor">Will hold the populated grantor entity, if applicable</param>
    ''' <param name="grantee">Will hold the populated grantee entity, if applicable</param>
    ''' <param name="image">Will hold the populated image entity, if applicable</param>
    ''' <param name="results">Will hold validation/import results</param>
    ''' <param name="isValidating">Flags whether the read file worker is validating or importing</param>
    ''' <returns>String</returns>
    Private Function _IterateMappedFields(ByVal lineParts As String(), ByRef documentEntity As DocuProCommon.Entities.DocumentEntity, ByRef docInstrument As DocuProCommon.Entities.DocumentInstrumentEntity, ByRef legal As DocuProCommon.POCO.DataIntegrationWizard.Legal, ByRef grantor As DocuProCommon.Entities.PartyEntity, ByRef grantee As DocuProCommon.Entities.PartyEntity, ByRef image As DocuProCommon.Entities.ImageEntity, ByRef results As DocuProCommon.POCO.DataIntegrationWorkerReadFileResults, ByVal isValidating As Boolean) As String
        ' Stays empty when no ImagePath field is mapped.
        Dim documentImagePath As String = String.Empty

        ' Columns with no mapping or mapped to None are skipped. Values are applied in mapping
        ' order, so a later mapping to the same property overwrites an earlier one.
        For Each mappedField In _wizardData.MappedFieldSettings.MappedFields.Where(Function(item) item.MappedDocumentProField IsNot Nothing AndAlso item.MappedDocumentProField.Field <> DataIntegrationWizardDocumentProFields.None)
            ' FieldIndex must be within lineParts, or the indexer throws.
            Dim val As String = lineParts(mappedField.FieldIndex).Trim
            'here, do something with the value.  if the datatype is varchar and the value is longer than the max
            'length, trim it down
            If mappedField.MappedDocumentProField.DataType IsNot Nothing AndAlso mappedField.MappedDocumentProField.DataType.Equals("varchar", StringComparison.OrdinalIgnoreCase) AndAlso IsNumeric(mappedField.MappedDocumentProField.MaxLength) Then
                If val.Length > CInt(mappedField.MappedDocumentProField.MaxLength) Then
                    ' AlternateText containing a comma is left over length on purpose.
                    If mappedField.MappedDocumentProField.Field <> DataIntegrationWizardDocumentProFields.AlternateText Then
                        val = val.Substring(0, CInt(mappedField.MappedDocumentProField.MaxLength))
                    ElseIf Not val.Contains(",") Then
                        'alternate text is a special case - if a comma is in the string and the string is longer than the
                        'max length (7) we leave it because usually the comma will properly delimit the number string down
                        'below to the max length we need.  if there's no comma, we just truncate.  the number split code
                        'will take care of handling the comma so we end up with proper data before the attempted import/
                        val = val.Substring(0, CInt(mappedField.MappedDocumentProField.MaxLength))
                    End If
                End If
            End If

            If mappedField.MappedDocumentProField.Field = DataIntegrationWizardDocumentProFields.Township Then
                ' Padding runs after truncation and only lengthens short values. With a minimum of
                ' 3, "7" becomes "007", while "1234" is left unchanged.
                If Me.MinimumTownshipDigits > 0 AndAlso Not String.IsNullOrWhiteSpace(val) Then
                    val = val.PadLeft(Me.MinimumTownshipDigits, "0")
                End If
            End If

            If mappedField.MappedDocumentProField.Field = DataIntegrationWizardDocumentProFields.Range Then
                If Me.MinimumRangeDigits > 0 AndAlso Not String.IsNullOrWhiteSpace(val) Then
                    val = val.PadLeft(Me.MinimumRangeDigits, "0")
                End If
            End If

            If mappedField.MappedDocumentProField.Field = DataIntegrationWizardDocumentProFields.Section Then
                If Not String.IsNullOrWhiteSpace(val) Then
                    ' Sections are always at least two digits, so "5" becomes "05".
                    val = val.PadLeft(2, "0")
                End If
            End If

            'trim any leading zeroes on the document number
            If mappedField.MappedDocumentProField.Field = DataIntegrationWizardDocumentProFields.DocumentNumber Then
                ' "0042" becomes "42", and an all-zero value becomes an empty string.
                val = val.TrimStart("0")
            End If

            ' A Nothing type sends the value to the special handling below instead of
            ' _SetPropertyValue.
            Dim objectType As System.Type = _GetObjectType(documentEntity, docInstrument, mappedField)

            If objectType IsNot Nothing Then
                '=========================================================================================================================
                ' regular fields
                '=========================================================================================================================
                Me._SetPropertyValue(documentEntity, docInstrument, mappedField, val, legal, grantor, grantee, objectType, results, isValidating)
            Else
                ' The sort order goes to every one of grantee, grantor and legal that is present.
                ' Non-numeric values are ignored. CInt rounds fractions to even ("2.5" gives 2)
                ' and throws on overflow.
                If IsNumeric(val) AndAlso mappedField.MappedDocumentProField.Field = DataIntegrationWizardDocumentProFields.SortOrder Then
                    If grantee IsNot Nothing Then
                        grantee.SortOrder = CInt(val)
                    End If

                    If grantor IsNot Nothing Then
                        grantor.SortOrder = CInt(val)
                    End If

                    If legal IsNot Nothing Then
                        legal.SortOrder = CInt(val)
                    End If
                ElseIf Not String.IsNullOrWhiteSpace(val) AndAlso mappedField.MappedDocumentProField.Field = DataIntegrationWizardDocumentProFields.QuarterSection Then
                    If legal IsNot Nothing Then
                        legal.QuarterSection = val
                    End If
                ElseIf Not String.IsNullOrWhiteSpace(val) AndAlso mappedField.MappedDocumentProField.Field = DataIntegrationWizardDocumentProFields.SixteenthSection Then
                    If legal IsNot Nothing Then
                        legal.SixteenthSection = val
                    End If
                End If

                'grab the current image path if this is the image path field
                If mappedField.MappedDocumentProField.Field = DataIntegrationWizardDocumentProFields.ImagePath Then
                    ' The file must exist when the line is read. Otherwise no image entity is made
                    ' for this line.
                    If Not String.IsNullOrWhiteSpace(val) AndAlso File.Exists(val) Then
                        Dim fi As New FileInfo(val)
                        If fi IsNot Nothing Then
                            'get the page number
                            Dim pageNumber As Integer
                            Dim pageNumString As String
                            'get page number
                            If Me._wizardData.SharedSettings.ImageNameFormatId = 1 Then
                                'the image format is the locking id in the middle of several groups of hyphen separated
                                'numbers: round-township-range-section-locking id-page number.tif, with each group being
                                '3 numbers.
                                Dim hyphenCount As Integer = fi.Name.Length - fi.Name.Replace("-", String.Empty).Length
                                ' Dropping the extension and taking the segment at index
                                ' hyphenCount picks the last hyphen group, so
                                ' "001-002-003-004-005-006.tif" has 5 hyphens and gives "006",
                                ' page 6. CInt throws if that last group is not numeric.
                                pageNumString = fi.Name.ToLower.Replace(fi.Extension.ToLower, String.Empty).Split("-")(hyphenCount)
                                pageNumber = CInt(pageNumString)
                            Else
                                ' Pages come from the last period-separated segment before ".tif",
                                ' so "13-74.2.tif" has 2 periods and gives segment 1, "2", page 2.
                                ' A name with only one period leaves pageNumber at 0.
                                Dim periodCount As Integer = fi.Name.Length - fi.Name.Replace(".", String.Empty).Length
                                'The Image format is the unlock id immediately in front of the page number extension
                                '(ie 13-74-A.tif)
                                If periodCount > 1 Then
                                    pageNumString = fi.Name.ToLower.Replace(fi.Extension.ToLower, String.Empty).Split(".")(periodCount - 1)
                                    pageNumber = CInt(pageNumString)
                                End If
                            End If

                            ' A new image entity replaces any earlier one each time a readable
                            ' image path is found. Its page number stays 0 when the name could not
                            ' be parsed.
                            image = New ImageEntity()
                            image.PageNumber = pageNumber
                        End If
                    End If

                    ' The path is returned even when it is blank or the file does not exist, in
                    ' which case no image entity is created. If several fields map to ImagePath,
                    ' the last one wins.
                    documentImagePath = val
                End If
            End If
        Next

        Return documentImagePath
    End Function

#End Region
End Class
