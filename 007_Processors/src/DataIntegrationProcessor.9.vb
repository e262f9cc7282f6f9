' Applies the values of one source line to document, instrument, legal and party entities, checks
' raw values against text-length and integer-range limits, and writes plain-text reports of what
' an import run found or changed. _SetPropertyValue routes each mapped field by its target table
' name. Plain columns go through _SetPropertyValueFromString, which converts the string by the
' field's declared data type and sets it by reflection. Lookup tables (cities, subdivisions,
' instruments) are resolved through the DALs, and their names are collected into the shared
' results object. _ValidateDataFieldValues fills the results' TruncatedFields and InvalidFields
' lists, and the _Write* methods turn those lists, plus the duplicate and added-name lists, into
' files. The report file names are built from _wizardData's step choices, args.IsValidating and
' StartTime.
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports DocuProCommon.Entities
Imports DocuProCommon.Arguments
Imports DocuProCommon.POCO
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Events
Imports DocuProCommon.Core
Imports SoldaZa.DAL
Imports DocuProSecUtil
Imports System.Text
Imports System.IO

Partial Public Class DataIntegrationProcessor

#Region "Constants"

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Sets one mapped field value onto the entity that matches its table name, where the table
    ''' name is compared ignoring case; a table name that matches no branch leaves everything
    ''' untouched. legal, grantor and grantee are ByRef so they can be created lazily on the first
    ''' non-blank value, which lets the caller tell from Nothing that a line carried no legal or
    ''' party data. For cities, subdivisions and instruments, new rows are written only when
    ''' Step2Choice is not SkipData and isValidating is False. The value is added to results in
    ''' every such case, so analyze and validate runs still report what would be added.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PlaceHolderForMethodOrConstructorWithNoCode)>
    Private Sub _SetPropertyValue(documentEntity As DocumentEntity, docInstrument As DocumentInstrumentEntity, mappedField As DataIntegrationWizardMappedField, fieldValue As String,
                                  ByRef legal As DataIntegrationWizard.Legal, ByRef grantor As PartyEntity, ByRef grantee As PartyEntity, objectType As Type,
                                  ByRef results As DataIntegrationWorkerReadFileResults, isValidating As Boolean)

        ' The property is looked up on objectType but later set on whichever entity the table
        ' routes to. objectType must therefore be that entity's type, and PropertyFieldName must
        ' name a public property of it for the plain-column branches below.
        Dim propertyInfo As PropertyInfo = objectType.GetProperty(mappedField.MappedDocumentProField.PropertyFieldName)

        ' Document and docinstrument columns are always assigned, even when blank, so a blank
        ' value can clear a date or set an empty string.
        If mappedField.MappedDocumentProField.TableName.Equals("documents", StringComparison.OrdinalIgnoreCase) Then
            Me._SetPropertyValueFromString(documentEntity, mappedField, fieldValue, propertyInfo)
        ElseIf mappedField.MappedDocumentProField.TableName.Equals("docinstruments", StringComparison.OrdinalIgnoreCase) Then
            Me._SetPropertyValueFromString(docInstrument, mappedField, fieldValue, propertyInfo)
        ElseIf mappedField.MappedDocumentProField.TableName.Equals("legals", StringComparison.OrdinalIgnoreCase) Then
            ' Blank legal values are ignored, so a legal object is only created once some legal
            ' column actually has data.
            If Not String.IsNullOrWhiteSpace(fieldValue) Then
                If legal Is Nothing Then
                    legal = New DataIntegrationWizard.Legal()
                End If
                Me._SetPropertyValueFromString(legal, mappedField, fieldValue, propertyInfo)
            End If
        ElseIf mappedField.MappedDocumentProField.TableName.Equals("parties", StringComparison.OrdinalIgnoreCase) Then
            ' PartyType is set only when the party is first created, so later grantor or grantee
            ' columns on the same line add to the same object without resetting it. Fields on the
            ' parties table other than GRANTOR and GRANTEE fall through and are ignored.
            If mappedField.MappedDocumentProField.Field = DataIntegrationWizardDocumentProFields.GRANTOR Then
                If Not String.IsNullOrWhiteSpace(fieldValue) Then
                    If grantor Is Nothing Then
                        grantor = New PartyEntity()
                        grantor.PartyType = 1
                    End If
                    Me._SetPropertyValueFromString(grantor, mappedField, fieldValue, propertyInfo)
                End If
            ElseIf mappedField.MappedDocumentProField.Field = DataIntegrationWizardDocumentProFields.GRANTEE Then
                If Not String.IsNullOrWhiteSpace(fieldValue) Then
                    If grantee Is Nothing Then
                        grantee = New PartyEntity()
                        grantee.PartyType = 2
                    End If
                    Me._SetPropertyValueFromString(grantee, mappedField, fieldValue, propertyInfo)
                End If
            End If
        ElseIf mappedField.MappedDocumentProField.TableName.Equals("cities", StringComparison.OrdinalIgnoreCase) Then
            ' The city lookup runs, and legal is created, before the blank check, so a mapped city
            ' column always leaves the caller with a legal object even when the value is blank.
            ' When the lookup finds an id, it is used directly and nothing is recorded as added.
            Dim cityId As Integer? = Me._legalsDal.Value.GetCityId(fieldValue)
            If legal Is Nothing Then
                legal = New DataIntegrationWizard.Legal()
            End If
            If cityId.HasValue Then
                legal.CityId = cityId.Value
            ElseIf Not String.IsNullOrWhiteSpace(fieldValue) Then
                ' Creation is skipped in SkipData mode and during validation, leaving legal.CityId
                ' unchanged. After AddCity, legal takes whatever CityId the city item holds.
                If _wizardData.Step2Choice <> DataIntegrationWizardStep2Choice.SkipData AndAlso Not isValidating Then
                    Dim city As New CityEditItem()
                    city.Name = fieldValue
                    Me._legalsDal.Value.AddCity(city)
                    legal.CityId = city.CityId
                End If
                ' The Contains check keeps each unknown name once, so a city repeated on a
                ' thousand lines appears a single time in the added-cities report.
                If Not results.AddedCities.Contains(fieldValue) Then
                    results.AddedCities.Add(fieldValue)
                End If
            End If
        ElseIf mappedField.MappedDocumentProField.TableName.Equals("subdivisions", StringComparison.OrdinalIgnoreCase) Then
            ' Mirrors the city branch: the lookup runs and legal is created first, an existing id
            ' is used as is, and only unknown non-blank names are created and recorded.
            Dim subdivisionId As Integer? = Me._legalsDal.Value.GetSubdivisionId(fieldValue)
            If legal Is Nothing Then
                legal = New DataIntegrationWizard.Legal()
            End If
            If subdivisionId.HasValue Then
                legal.SubdivisionId = subdivisionId.Value
            ElseIf Not String.IsNullOrWhiteSpace(fieldValue) Then
                If _wizardData.Step2Choice <> DataIntegrationWizardStep2Choice.SkipData AndAlso Not isValidating Then
                    Dim subdivision As New SubdivisionEditItem()
                    subdivision.Name = fieldValue
                    ' The new subdivision takes legal.CityId as it stands at this moment. It is
                    ' only linked to this line's city if the city field was applied to the same
                    ' legal earlier; otherwise it gets whatever CityId the legal already held.
                    subdivision.CityId = legal.CityId
                    Me._legalsDal.Value.AddSubdivision(subdivision)
                    legal.SubdivisionId = subdivision.SubdivisionID
                End If
                If Not results.AddedSubdivisions.Contains(fieldValue) Then
                    results.AddedSubdivisions.Add(fieldValue)
                End If
            End If
        ElseIf mappedField.MappedDocumentProField.TableName.Equals("instruments", StringComparison.OrdinalIgnoreCase) Then
            ' Unlike cities and subdivisions, a blank instrument value skips the lookup entirely.
            ' docInstrument must be non-null here because its InstrumentId is assigned directly.
            If Not String.IsNullOrWhiteSpace(fieldValue) Then
                Dim instrumentId As Integer? = Me._instrumentDal.Value.GetInstrumentId(fieldValue)
                If instrumentId.HasValue Then
                    docInstrument.InstrumentId = instrumentId.Value
                ElseIf Not String.IsNullOrWhiteSpace(fieldValue) Then
                    ' A new instrument is created as an active document type with only the main
                    ' tab shown and every other tab flag off. docInstrument then takes whatever
                    ' InstrumentId the entity holds after AddInstrument returns.
                    If _wizardData.Step2Choice <> DataIntegrationWizardStep2Choice.SkipData AndAlso Not isValidating Then
                        Dim instrument As New InstrumentEntity()
                        instrument.Name = fieldValue
                        instrument.IsDocumentType = True
                        instrument.Active = True
                        instrument.CanRelease = False
                        instrument.ExportToiDoc = True
                        instrument.ShowMainTab = True
                        instrument.ShowFeeTab = False
                        instrument.ShowRelatingTab = False
                        instrument.ShowLegalsTab = False
                        instrument.ShowExtendedTab = False
                        instrument.ShowAssessorTab = False
                        instrument.ShowCollateralTab = False
                        instrument.ShowBirthTab = False
                        instrument.ShowDeathTab = False
                        instrument.ShowCPLTab = False
                        instrument.ShowBusinessRegistrationTab = False
                        instrument.PT55 = False
                        Me._instrumentDal.Value.AddInstrument(instrument)
                        docInstrument.InstrumentId = instrument.InstrumentId
                    End If
                    ' Recorded whether or not the instrument was created, so the instrument report
                    ' lists the same names in analyze, validate and live runs.
                    If Not results.AddedInstruments.Contains(fieldValue) Then
                        results.AddedInstruments.Add(fieldValue)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Converts the raw string by the mapped column's DataType, matched by substring and ignoring
    ''' case, and sets it by reflection. Values that cannot be converted are silently skipped,
    ''' leaving the property's previous value in place.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PlaceHolderForMethodOrConstructorWithNoCode)>
    Private Sub _SetPropertyValueFromString(entity As Object, mappedField As DataIntegrationWizardMappedField, fieldValue As String, propertyInfo As PropertyInfo)

        ' Any type containing "char" (for example varchar, nvarchar or char) receives the string
        ' unchanged, with no length check; lengths are checked separately in
        ' _ValidateDataFieldValues.
        If mappedField.MappedDocumentProField.DataType.ToLower.Contains("char") Then
            propertyInfo.SetValue(entity, fieldValue.ToString())
        ElseIf mappedField.MappedDocumentProField.DataType.ToLower.Contains("date") Then
            ' An unparseable non-blank date such as "13/45/x" sets nothing, while a blank value
            ' explicitly sets Nothing. The property must therefore accept Nothing, for example a
            ' nullable date.
            If IsDate(fieldValue) Then
                propertyInfo.SetValue(entity, CDate(fieldValue))
            ElseIf String.IsNullOrWhiteSpace(fieldValue) Then
                propertyInfo.SetValue(entity, Nothing)
            End If
        Else
            ' Every remaining type is treated as an integer. A non-numeric string such as "abc" is
            ' skipped by IsNumeric before any conversion is attempted.
            If IsNumeric(fieldValue) Then
                Try
                    ' CInt rounds fractions with banker's rounding, so "2.5" becomes 2 and "3.7"
                    ' becomes 4. A value such as "3000000000" passes IsNumeric but overflows
                    ' Integer, is caught, and leaves the property unchanged.
                    Dim val As Integer = CInt(fieldValue)
                    propertyInfo.SetValue(entity, val)
                Catch ae As OverflowException
                    'DoNothing
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks one line's raw values before import and appends problems to results. Varchar values
    ''' longer than their MaxLength go to TruncatedFields, and int values that do not parse or fall
    ''' outside the sql_server_min_int_value..sql_server_max_int_value range go to InvalidFields.
    ''' documentNumber is stored with each problem so the reports can point back to the source
    ''' record.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PlaceHolderForMethodOrConstructorWithNoCode)>
    Private Sub _ValidateDataFieldValues(results As DataIntegrationWorkerReadFileResults, lineParts() As String, documentNumber As String)
        ' Only fields mapped to a real DocumentPro field (Field other than 0) are checked;
        ' unmapped columns are skipped.
        For Each mappedField As DataIntegrationWizardMappedField In Me._wizardData.MappedFieldSettings.MappedFields.
            Where(Function(item)
                      Return item.MappedDocumentProField IsNot Nothing AndAlso item.MappedDocumentProField.Field <> 0
                  End Function)

            ' FieldIndex must be within lineParts, or this line throws. Values are trimmed before
            ' checking, so surrounding spaces never count toward the length.
            Dim fieldValue As String = lineParts(mappedField.FieldIndex).Trim()

            ' Blank values and fields with no DataType are never reported.
            If Not String.IsNullOrWhiteSpace(fieldValue) AndAlso mappedField.MappedDocumentProField.DataType IsNot Nothing Then
                ' DataType must equal "varchar" exactly, ignoring case, and MaxLength must be
                ' numeric. A non-numeric MaxLength skips the length check entirely.
                If mappedField.MappedDocumentProField.DataType.Equals("varchar", StringComparison.OrdinalIgnoreCase) AndAlso
                    IsNumeric(mappedField.MappedDocumentProField.MaxLength) Then
                    ' For example, MaxLength "10" and a trimmed value "ABCDEFGHIJKL" (12
                    ' characters) is recorded with MaxLength 10; a value of exactly 10 characters
                    ' passes.
                    If fieldValue.Length > CInt(mappedField.MappedDocumentProField.MaxLength) Then
                        results.TruncatedFields.Add(New DataIntegrationWizardTruncatedField() With {.DocumentProField = mappedField.MappedDocumentProField.Field, .DocumentNumber = documentNumber, .FieldValue = fieldValue, .MaxLength = CInt(mappedField.MappedDocumentProField.MaxLength)})
                    End If
                ElseIf mappedField.MappedDocumentProField.DataType.Equals("int", StringComparison.OrdinalIgnoreCase) Then
                    Try
                        ' Parsing into Long lets values beyond the Integer range be compared
                        ' instead of throwing. For example, "3000000000" parses and is then caught
                        ' by the range test below.
                        Dim number As Long = CLng(fieldValue)
                        ' Both bounds are exclusive tests, so values equal to either constant are
                        ' accepted.
                        If number < sql_server_min_int_value OrElse number > sql_server_max_int_value Then
                            results.InvalidFields.Add(New DataIntegrationWizardInvalidField() With {.DocumentProField = mappedField.MappedDocumentProField.Field, .DocumentNumber = documentNumber, .FieldValue = fieldValue})
                        End If
                    Catch ex As Exception
                        ' Any conversion failure counts as invalid, for example "12a", or a number
                        ' too large even for Long. Note that CLng rounds "12.6" to 13 rather than
                        ' failing.
                        results.InvalidFields.Add(New DataIntegrationWizardInvalidField() With {.DocumentProField = mappedField.MappedDocumentProField.Field, .DocumentNumber = documentNumber, .FieldValue = fieldValue})
                    End Try
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the duplicated-lines report only when results.DuplicateLines has entries. The file
    ''' name is chosen by the Step2Choice/Step1Choice/IsValidating combination, and the file goes
    ''' into SharedSettings.OutputFileFolder.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PlaceHolderForMethodOrConstructorWithNoCode)>
    Private Sub _WriteAnalyzeDataDuplicateLineResults(args As DataIntegrationWizardDataArgs, results As DataIntegrationWorkerReadFileResults)
        ' Without wizard data or results there is nothing to name or report, so the method returns
        ' quietly.
        If _wizardData IsNot Nothing AndAlso results IsNot Nothing Then
            If results.DuplicateLines.Any Then
                Dim reportName As String = String.Empty

                ' SkipData runs are analysis only, so IsValidating does not change the name here.
                ' UpdateData and DeleteDocuments names ignore Step1Choice.
                If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.SkipData Then
                    If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                        reportName = data_and_images_analyze_duplicated_lines_file_name
                    Else
                        reportName = data_analyze_duplicated_lines_file_name
                    End If
                ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.UpdateData Then
                    If args.IsValidating Then
                        reportName = data_update_validate_duplicated_lines_file_name
                    Else
                        reportName = data_update_duplicated_lines_file_name
                    End If
                ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.CreateDocuments Then
                    If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                        If args.IsValidating Then
                            reportName = data_and_images_create_validate_duplicated_lines_file_name
                        Else
                            reportName = data_and_images_create_duplicated_lines_file_name
                        End If
                    Else
                        If args.IsValidating Then
                            reportName = "data_create_validate_duplicated_lines"
                        Else
                            reportName = data_create_duplicated_lines_file_name
                        End If
                    End If
                ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.DeleteDocuments Then
                    If args.IsValidating Then
                        reportName = data_delete_validate_duplicated_lines_file_name
                    Else
                        reportName = data_delete_duplicated_lines_file_name
                    End If
                End If

                ' The 14-digit StartTime stamp is shared by every report of one run, so files from
                ' the same run sort and group together, and a later run does not overwrite them.
                Dim fileName As String = $"{reportName}_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                Dim filePath As String = Path.Combine(Me._wizardData.SharedSettings.OutputFileFolder, fileName)

                Dim reportText As New StringBuilder()
                ' The lazy pattern "<.*?>" strips each tag separately, so "<b>Title</b>" becomes
                ' "Title" rather than being removed whole. This turns the formatted title into
                ' plain text for the file.
                Dim baseTitle As String = Regex.Replace(GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True), "<.*?>", String.Empty)
                reportText.AppendLine(baseTitle)
                ' "N0" formats with the current culture's group separator, so 1234 prints as
                ' "1,234" under en-US.
                reportText.AppendLine($"Number of lines duplicated in source file: {results.DuplicateLines.Count.ToString("N0")}")
                reportText.AppendLine()

                ' Each entry pairs the duplicated line text (StringValue) with how many times it
                ' occurred (IntegerValue).
                For Each dupLine As StringIntegerContainer In results.DuplicateLines
                    reportText.AppendLine($"Line: {dupLine.StringValue} - Occurrences: {dupLine.IntegerValue}")
                Next

                File.WriteAllText(filePath, reportText.ToString())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the invalid-integer report only when results.InvalidFields has entries. Each record
    ''' lists the document number, the field's enum description, the allowed range and the raw
    ''' value.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PlaceHolderForMethodOrConstructorWithNoCode)>
    Private Sub _WriteAnalyzeDataInvalidFieldValuesResults(args As DataIntegrationWizardDataArgs, results As DataIntegrationWorkerReadFileResults)
        If _wizardData IsNot Nothing AndAlso results IsNot Nothing Then
            ' Unlike the duplicate report, the full file name including timestamp is built inline.
            ' SkipData and CreateDocuments only set a name for the DataAndImages and DataOnly
            ' choices.
            If results.InvalidFields.Any Then
                Dim fileName As String = Nothing
                If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.SkipData Then
                    If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                        fileName = $"data_and_images_analyze_invalid_data_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                    ElseIf _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataOnly Then
                        fileName = $"data_analyze_invalid_data_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                    End If
                ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.UpdateData Then
                    If args.IsValidating Then
                        fileName = $"data_update_validate_invalid_data_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                    Else
                        fileName = $"data_update_invalid_data_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                    End If
                ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.CreateDocuments Then
                    If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                        If args.IsValidating Then
                            fileName = $"data_and_images_create_validate_invalid_data_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                        Else
                            fileName = $"data_and_images_create_invalid_data_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                        End If
                    ElseIf _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataOnly Then
                        If args.IsValidating Then
                            fileName = $"data_create_validate_invalid_data_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                        Else
                            fileName = $"data_create_invalid_data_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                        End If
                    End If
                End If
                ' File.WriteAllText creates or overwrites this file; the output folder itself must
                ' already exist.
                Dim filePath As String = Path.Combine(Me._wizardData.SharedSettings.OutputFileFolder, fileName)

                Dim reportText As New StringBuilder()
                Dim baseTitle As String = Regex.Replace(GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True), "<.*?>", String.Empty)
                reportText.AppendLine(baseTitle)
                reportText.AppendLine($"Number of fields with invalid numeric data: {results.InvalidFields.Count.ToString("N0")}")
                reportText.AppendLine()

                For Each field As DataIntegrationWizardInvalidField In results.InvalidFields
                    reportText.AppendLine($"Document Number: {field.DocumentNumber}")
                    reportText.AppendLine($"    Field: {EnumHelpers.GetEnumDescription(field.DocumentProField)}")
                    ' The range printed is taken from the same two constants that
                    ' _ValidateDataFieldValues tested against, so the report and the check stay in
                    ' step.
                    reportText.AppendLine($"    Valid Range: {sql_server_min_int_value.ToString()} through {sql_server_max_int_value.ToString()}")
                    reportText.AppendLine($"    Field Value: {field.FieldValue}")
                    reportText.AppendLine()
                Next

                File.WriteAllText(filePath, reportText.ToString())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the truncation report only when results.TruncatedFields has entries, using the same
    ''' naming scheme and title handling as the other reports.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PlaceHolderForMethodOrConstructorWithNoCode)>
    Private Sub _WriteAnalyzeDataTruncatedFieldsResults(args As DataIntegrationWizardDataArgs, results As DataIntegrationWorkerReadFileResults)
        If _wizardData IsNot Nothing AndAlso results IsNot Nothing Then
            If results.TruncatedFields.Any Then
                Dim fileName As String = Nothing
                If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.SkipData Then
                    If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                        fileName = $"data_and_images_analyze_truncated_fields_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                    Else
                        fileName = $"data_analyze_truncated_fields_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                    End If
                ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.UpdateData Then
                    If args.IsValidating Then
                        fileName = $"data_update_validate_truncated_fields_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                    Else
                        fileName = $"data_update_truncated_fields_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                    End If
                ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.CreateDocuments Then
                    If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                        If args.IsValidating Then
                            fileName = $"data_and_images_create_validate_truncated_fields_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                        Else
                            fileName = $"data_and_images_create_truncated_fields_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                        End If
                    ElseIf _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataOnly Then
                        If args.IsValidating Then
                            fileName = $"data_create_validate_truncated_fields_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                        Else
                            fileName = $"data_create_truncated_fields_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                        End If
                    End If
                End If
                Dim filePath As String = Path.Combine(Me._wizardData.SharedSettings.OutputFileFolder, fileName)

                Dim reportText As New StringBuilder()
                Dim baseTitle As String = Regex.Replace(GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True), "<.*?>", String.Empty)
                reportText.AppendLine(baseTitle)
                reportText.AppendLine($"Number of fields that would be truncated: {results.TruncatedFields.Count.ToString("N0")}")
                reportText.AppendLine()

                For Each field As DataIntegrationWizardTruncatedField In results.TruncatedFields
                    reportText.AppendLine($"Document Number: {field.DocumentNumber}")
                    reportText.AppendLine($"    Field: {EnumHelpers.GetEnumDescription(field.DocumentProField)}")
                    reportText.AppendLine($"    Max Length: {field.MaxLength}")
                    reportText.AppendLine($"    Field Value: {field.FieldValue}")
                    ' The printed length is that of the trimmed value stored during validation, so
                    ' comparing it with Max Length shows how many characters would be lost, for
                    ' example 12 against 10.
                    reportText.AppendLine($"    Length of Value: {field.FieldValue.Length.ToString()}")
                    reportText.AppendLine()
                Next

                File.WriteAllText(filePath, reportText.ToString())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the problem reports, this always writes a file when wizard data and results exist,
    ''' even when no cities were added, in which case it reports a count of 0. Only SkipData,
    ''' CreateDocuments and UpdateData choose a name here.
    ''' </summary>
    Private Sub _WriteDataAddedCitiesResults(args As DataIntegrationWizardDataArgs, results As DataIntegrationWorkerReadFileResults)
        If _wizardData IsNot Nothing AndAlso results IsNot Nothing Then
            Dim reportName As String = String.Empty

            If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.SkipData Then
                If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                    reportName = $"data_and_images_analyze_added_cities_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                Else
                    reportName = $"data_analyze_added_cities_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                End If
            ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.CreateDocuments Then
                If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                    reportName = $"{If(args.IsValidating, "data_and_images_create_validate_added_cities", "data_and_images_create_added_cities")}_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                ElseIf _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataOnly Then
                    reportName = $"{If(args.IsValidating, "data_create_validate_added_cities", "data_create_added_cities")}_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                End If
            ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.UpdateData Then
                reportName = $"{If(args.IsValidating, "data_update_validate_added_cities", "data_update_added_cities")}_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
            End If

            Dim filePath As String = Path.Combine(Me._wizardData.SharedSettings.OutputFileFolder, reportName)

            Dim reportText As New StringBuilder()
            Dim baseTitle As String = Regex.Replace(GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True), "<.*?>", String.Empty)
            reportText.AppendLine(baseTitle)

            ' The header wording follows the run mode. SkipData says "would be added"; otherwise
            ' validation says "that would be created" and a live run says "created". For example,
            ' three cities in a live UpdateData run print "Number of cities created: 3".
            If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.SkipData Then
                reportText.AppendLine($"Number of cities that would be added: {results.AddedCities.Count.ToString("N0")}")
            Else
                reportText.AppendLine($"Number of cities {If(args.IsValidating, "that would be ", "")}created: {results.AddedCities.Count.ToString("N0")}")
            End If
            reportText.AppendLine()

            ' Names are listed alphabetically using the default string comparison, not in the
            ' order they were met in the file.
            For Each city As String In results.AddedCities.OrderBy(Function(item) item)
                reportText.AppendLine(city)
            Next

            File.WriteAllText(filePath, reportText.ToString())
        End If
    End Sub

    ''' <summary>
    ''' Same structure as the added-cities report, driven by results.AddedInstruments. It always
    ''' writes a file, even with a count of 0.
    ''' </summary>
    Private Sub _WriteDataAddedInstrumentsResults(args As DataIntegrationWizardDataArgs, results As DataIntegrationWorkerReadFileResults)
        If _wizardData IsNot Nothing AndAlso results IsNot Nothing Then
            Dim reportName As String = String.Empty

            If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.SkipData Then
                If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                    reportName = $"data_and_images_analyze_added_instruments_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                Else
                    reportName = $"data_analyze_added_instruments_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                End If
            ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.CreateDocuments Then
                If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                    reportName = $"{If(args.IsValidating, "data_and_images_create_validate_added_instruments", "data_and_images_create_added_instruments")}_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                ElseIf _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataOnly Then
                    reportName = $"{If(args.IsValidating, "data_create_validate_added_instruments", "data_create_added_instruments")}_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
                End If
            ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.UpdateData Then
                reportName = $"{If(args.IsValidating, "data_update_validate_added_instruments", "data_update_added_instruments")}_{Me.StartTime.ToString("yyyyMMddHHmmss")}.txt"
            End If

            Dim filePath As String = Path.Combine(Me._wizardData.SharedSettings.OutputFileFolder, reportName)

            Dim reportText As New StringBuilder()
            Dim baseTitle As String = Regex.Replace(GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True), "<.*?>", String.Empty)
            reportText.AppendLine(baseTitle)

            ' The header wording follows the run mode as in the cities report, so an analysis run
            ' says instruments "would be added", while a live create or update run says they were
            ' "created".
            If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.SkipData Then
                reportText.AppendLine($"Number of instruments that would be added: {results.AddedInstruments.Count.ToString("N0")}")
            Else
                reportText.AppendLine($"Number of instruments {If(args.IsValidating, "that would be ", "")}created: {results.AddedInstruments.Count.ToString("N0")}")
            End If
            reportText.AppendLine()

            ' Instrument names are sorted the same way as city names, so the two reports read
            ' consistently side by side.
            For Each instrument As String In results.AddedInstruments.OrderBy(Function(item) item)
                reportText.AppendLine(instrument)
            Next

            File.WriteAllText(filePath, reportText.ToString())
        End If
    End Sub

#End Region

End Class
