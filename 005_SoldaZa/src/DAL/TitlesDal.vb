Imports DocuProCommon.Arguments
Imports DocuProCommon.Entities
Imports DocuProCommon.Interfaces
Imports DocuProCommon.POCO.Lookups
Imports System.Data.Entity
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Logging
Imports SoldaZa.Data
Imports DocuProCommon.Criteria
Imports DocuProCommon.POCO

Namespace DAL
Public Class TitlesDal

	Private Const VALIDATED_LOG_TITLE As String = "Validated"
	Private ReadOnly _connectionString As String


	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Constructor)>
	Public Sub New()

		'This one will be used be normal code
		_connectionString = My.Settings.PrimaryConnectionString
	End Sub

	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Constructor)>
	Public Sub New(connectionString As String)

		'This one will be used by unit tests
		_connectionString = connectionString
	End Sub

	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
	Public Sub ActivateBrands(brands As List(Of TitleBrandEntity), active As Boolean)
		Using ctx As New DocuProDataContext(_connectionString)
			For Each b As TitleBrandEntity In brands
				Dim tb As TitleBrandEntity = ctx.TitleBrandEntities.Find(b.Id)
				tb.Active = active
			Next
			ctx.SaveChanges()
		End Using
	End Sub

	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
	Public Sub ActivateLookUps(lookUps As List(Of ITitleLookup), active As Boolean)
		If lookUps.Count = 0 Then Return
		Using ctx As New DocuProDataContext(_connectionString)
			' Every item is looked up in the entity set of the first item's runtime type, so the
			' list must hold one entity type only. Each Find can be answered from the context's
			' cache or by a query to the database, and all the changed flags are written in one
			' SaveChanges.
			Dim look As DbSet = ctx.Set(lookUps.FirstOrDefault.GetType)
			For Each l As ITitleLookup In lookUps
				Dim tl As ITitleLookup = look.Find(l.Id)
				tl.Active = active
			Next
			ctx.SaveChanges()
		End Using

	End Sub

	''' <summary>
	''' Writes one event log row in its own context. When only a user name is supplied, it first
	''' resolves that name to a user id.
	''' </summary>
	Public Sub AddEventLog(eventLogArgs As TitleEventLogArgs)
		Using ctx As New DocuProDataContext(_connectionString)
			Dim t As New TitleEventLogEntity
			' A name with a missing or zero UserId means the caller supplied the user by name. The
			' lookup compares upper-cased names, so "jdoe" matches "JDoe". If no user matches, the
			' id becomes the default value of the selected column. If two names differ only by
			' case, SingleOrDefault throws.
			If Not String.IsNullOrWhiteSpace(eventLogArgs.UserName) _
					AndAlso (eventLogArgs.UserId Is Nothing _
					OrElse eventLogArgs.UserId = 0) Then
				'We are using an override
				'See if we can figure out who did this
				eventLogArgs.UserId =
					(From user In ctx.UserEntities
					 Where user.UserName.ToUpper = eventLogArgs.UserName.ToUpper
					 Select user.UserId).SingleOrDefault
			End If
			With t
				.ActionType = eventLogArgs.ActionType
				.Details = eventLogArgs.Details
				' EntryDateTime records when the row was written, in local time. EventDateTime
				' keeps the caller's own time for the event.
				.EntryDateTime = DateTime.Now
				.EventDateTime = eventLogArgs.EventDateTime
				.Title = eventLogArgs.Title
				.TitleId = eventLogArgs.TitleId
				.UserId = eventLogArgs.UserId
				.Workstation = eventLogArgs.Workstation
			End With
			' The resolved UserId is written back into eventLogArgs as well as the new row, so the
			' caller sees the change.
			ctx.TitlesEventLogEntities.Add(t)
			ctx.SaveChanges()
		End Using

	End Sub

	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
	Public Sub AddBrand(brand As TitleBrandEntity)
		Using ctx As New DocuProDataContext(_connectionString)
			ctx.TitleBrandEntities.Add(brand)
			ctx.SaveChanges()
		End Using
	End Sub

	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
	Public Sub AddLookup(lookup As ITitleLookup)
		Using ctx As New DocuProDataContext(_connectionString)
			' The concrete runtime type picks the table, so lookup must be an instance of a mapped
			' entity class and not just any ITitleLookup.
			Dim look As DbSet = ctx.Set(lookup.GetType)
			look.Add(lookup)
			ctx.SaveChanges()
		End Using
	End Sub

	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
	Public Sub AddProtectedVIN(VIN As ProtectedVinEntity)
		Using ctx As New DocuProDataContext(_connectionString)
			ctx.ProtectedVinEntities.Add(VIN)
			ctx.SaveChanges()
		End Using
	End Sub

	''' <summary>
	''' Counts a title number as taken only when another title uses it. Passing the edited title's
	''' own id lets it keep its number.
	''' </summary>
	Public Function DoesTitleNumberExist(titleNumberToCheck As String, titleIdToIgnore As Integer) As Boolean
		Using ctx As New DocuProDataContext(_connectionString)
			Return (From titleEntity In ctx.TitleEntities
					Where titleEntity.Number = titleNumberToCheck And titleEntity.TitleId _
						  <> titleIdToIgnore
					Select titleEntity.TitleId).Any
		End Using
	End Function

	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
	Public Sub EditBrand(brand As TitleBrandEntity)
		Using ctx As New DocuProDataContext(_connectionString)
			' Attaching and then marking the entity Modified makes SaveChanges update every mapped
			' column from the passed object. Any property left unset overwrites the stored value.
			ctx.TitleBrandEntities.Attach(brand)
			ctx.Entry(brand).State = EntityState.Modified
			ctx.SaveChanges()
		End Using
	End Sub

	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
	Public Sub EditLookup(lookup As ITitleLookup)
		Using ctx As New DocuProDataContext(_connectionString)
			' The same full-row overwrite as EditBrand, with the table chosen from the lookup's
			' runtime type.
			Dim look As DbSet = ctx.Set(lookup.GetType)
			look.Attach(lookup)
			ctx.Entry(lookup).State = EntityState.Modified
			ctx.SaveChanges()
		End Using

	End Sub

	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
	Public Sub EditProtectedVIN(VIN As ProtectedVinEntity)
		Using ctx As New DocuProDataContext(_connectionString)
			ctx.ProtectedVinEntities.Attach(VIN)
			ctx.Entry(VIN).State = EntityState.Modified
			ctx.SaveChanges()
		End Using
	End Sub

	''' <summary>
	''' For a brand being edited, pass its own Id so its own row does not count as a clash.
	''' </summary>
	Public Function DoesBrandCodeExist(code As Integer, idToExclude As Integer) As Boolean
		Using ctx As New DocuProDataContext(_connectionString)
			Return (From brand In ctx.TitleBrandEntities
					Where brand.Code = code And brand.Id <> idToExclude).Any
		End Using
	End Function

	''' <summary>
	''' Only rows whose Active flag is true are returned. GetBrands, by contrast, returns every row.
	''' </summary>
	Public Function GetActiveBrands() As List(Of TitleBrandEntity)
		Using ctx As New DocuProDataContext(_connectionString)
			Dim looks As IQueryable(Of TitleBrandEntity) =
					From tbe As TitleBrandEntity In ctx.TitleBrandEntities
					Where tbe.Active AndAlso tbe.Active = True
					Select tbe

			Return looks.ToList

		End Using

	End Function

	Public Function GetBodyTypesForSearchControl(criteria As TitlesSearchDropdownCriteria) As _
		List(Of StringValueComboBoxItem)
		Using ctx As New DocuProDataContext(_connectionString)

			' In this mode the list also holds body codes that titles actually use, even if they
			' are inactive or missing from the lookup table. This lets a search match existing
			' data.
			If criteria.IncludeRecordsInTitlesTable Then
				Dim qryBodyTypes As IQueryable(Of String) =
					From bodyType As TitleBodyTypeEntity In ctx.TitleBodyTypeEntities
					Where bodyType.Active AndAlso bodyType.Active.Value
					Select bodyType.Code

				Dim qryBodyTypesFromTitles As IQueryable(Of String) = (From title As TitleEntity In ctx.TitleEntities
						 Where title.Body IsNot Nothing AndAlso title.Body <> String.Empty
						 Select title.Body)

				' Union removes duplicates in the database. ToList then ends the SQL part, so the
				' following join runs in memory against the enumerated body type table.
				Dim distinctBodyCodes As List(Of String) = qryBodyTypes.Union(qryBodyTypesFromTitles).ToList

				' This is a left outer join over all body type rows, active or not. A code with a
				' row shows "Code - Name", for example "SD - Sedan". A code used only on titles
				' shows itself twice, for example "XX - XX". In-memory string equality is
				' case-sensitive here.
				Dim qryBodyTypeInfo As IEnumerable(Of StringValueComboBoxItem) _
						= From bodyCode In distinctBodyCodes
						  Group Join bodyType In ctx.TitleBodyTypeEntities
						  On bodyCode Equals bodyType.Code
								Into foundBodyTypes = Group
						  From foundBodyType In foundBodyTypes.DefaultIfEmpty
						  Select New StringValueComboBoxItem With {
							.DisplayText =
								If(foundBodyType IsNot Nothing,
								   foundBodyType.Code & " - " & foundBodyType.Name,
								   bodyCode & " - " & bodyCode),
							.Value = bodyCode}

				Dim foo As List(Of StringValueComboBoxItem) = qryBodyTypeInfo.ToList

				' Sorting by DisplayText orders the items by code, because the code comes first in
				' the text.
				Return (From makeItem In foo
						Order By makeItem.DisplayText).ToList
			Else


				' Without title data, only active lookup rows are listed, sorted by code.
				Return (From bodyType As TitleBodyTypeEntity In ctx.TitleBodyTypeEntities
						Where bodyType.Active AndAlso bodyType.Active.Value
						Order By bodyType.Code
						Select New StringValueComboBoxItem With {
							.Value = bodyType.Code,
							.DisplayText = bodyType.Code & " - " & bodyType.Name}).ToList
			End If
		End Using
	End Function

	Public Function GetBrands() As List(Of TitleBrandEntity)
		Using ctx As New DocuProDataContext(_connectionString)
			Dim titleBrands As List(Of TitleBrandEntity) = ctx.TitleBrandEntities.ToList
			Return titleBrands.ToList
		End Using

	End Function

	''' <summary>
	''' The cast succeeds only when lookupType is a mapped entity type that implements ITitleLookup.
	''' All rows are returned, inactive ones included.
	''' </summary>
	Public Function GetLookups(lookupType As Type) As List(Of ITitleLookup)
		Using ctx As New DocuProDataContext(_connectionString)
			Dim table As DbSet = ctx.Set(lookupType)
			Dim qry As IQueryable(Of ITitleLookup) = DirectCast(table.AsQueryable, IQueryable(Of ITitleLookup))
			Return qry.ToList

		End Using
	End Function

	Public Function GetLiens(criteria As LienCriteria) As List(Of Lien)
		Using ctx As New DocuProDataContext(_connectionString)

			' A null Released is read as False, so the Released filter below treats unset rows as
			' not released.
			Dim qryLiens As IQueryable(Of Lien) =
					From titleLienEntity In ctx.TitleLienEntities
					Select New Lien() With {
						.DocumentId = titleLienEntity.DocumentId,
						.LienId = titleLienEntity.LienId,
						.Released = If(titleLienEntity.Released Is Nothing, False, titleLienEntity.Released),
						.TerminationDocumentId = titleLienEntity.TerminationDocumentId}


			' Each filter applies only when its criterion is set. With an empty criteria object,
			' every lien is returned.
			If criteria.TerminationDocumentId IsNot Nothing Then
				qryLiens = qryLiens.Where(Function(titleLien) titleLien.TerminationDocumentId = criteria.TerminationDocumentId)
			End If

			If criteria.Released.HasValue Then
				qryLiens = qryLiens.Where(Function(titleLien) titleLien.Released = criteria.Released)
			End If

			Return qryLiens.ToList
		End Using
	End Function

	Public Function GetMakesForSearchControl(criteria As TitlesSearchDropdownCriteria) As _
		List(Of StringValueComboBoxItem)



		Using ctx As New DocuProDataContext(_connectionString)

			' This uses the same union-then-left-join approach as GetBodyTypesForSearchControl,
			' except that make codes come from both Make1 and Make2 on titles.
			If criteria.IncludeRecordsInTitlesTable Then

				Dim qryMakes As IQueryable(Of String) =
					From make As TitleMakeEntity In ctx.TitleMakeEntities
					Where make.Active AndAlso make.Active.Value
					Select make.Code


				Dim qryMakesFromTitles As IQueryable(Of String) = From te As TitleEntity In ctx.TitleEntities
					 Where te.Make1 IsNot Nothing AndAlso te.Make1 <> String.Empty
					 Select te.Make1

				Dim qryMakes2FromTitles As IQueryable(Of String) = From te As TitleEntity In ctx.TitleEntities
					 Where te.Make2 IsNot Nothing AndAlso te.Make2 <> String.Empty
					 Select te.Make2

				Dim distinctMakeCodes As List(Of String) = qryMakes.Union(qryMakesFromTitles).Union(qryMakes2FromTitles).ToList

				' Makes render as "Name - Code", unlike body types. A code not found in the table
				' renders as "Code - Code". Sorting by DisplayText therefore mixes named makes and
				' bare codes alphabetically.
				Dim qryMakeInfo As IEnumerable(Of StringValueComboBoxItem) _
						= From makeCode In distinctMakeCodes
						  Group Join make In ctx.TitleMakeEntities
						  On makeCode Equals make.Code
								Into foundMakes = Group
						  From foundMake In foundMakes.DefaultIfEmpty
						  Select New StringValueComboBoxItem With {
							.DisplayText =
								If(foundMake IsNot Nothing,
								   foundMake.Name & " - " & foundMake.Code,
								   makeCode & " - " & makeCode),
							.Value = makeCode}


				Dim foo As IEnumerable(Of StringValueComboBoxItem) = qryMakeInfo
				Dim foo2 As List(Of StringValueComboBoxItem) = foo.ToList

				Return (From makeItem In foo2
						Order By makeItem.DisplayText).ToList

			 Else


				' Only active makes are listed, sorted by name, since the name leads the display
				' text.
				Return (From make As TitleMakeEntity In ctx.TitleMakeEntities
				Where make.Active AndAlso make.Active.Value
				Order By make.Name
				Select New StringValueComboBoxItem With {
						.Value = make.Code,
						.DisplayText = make.Name & " - " & make.Code}).ToList
			End If
		End Using
	End Function

	Public Function GetModelsForSearchControl(criteria As TitlesSearchDropdownCriteria) As _
		List(Of StringValueComboBoxItem)

		Using ctx As New DocuProDataContext(_connectionString)

			' Models follow the same pattern as makes: active lookup codes are combined with codes
			' used on titles, then left-joined for their names.
			If criteria.IncludeRecordsInTitlesTable Then

				Dim qryModels As IQueryable(Of String) =
						From model As TitleModelEntity In ctx.TitleModelEntities
						Where model.Active AndAlso model.Active.Value
						Select model.Code

				Dim qryModelsFromTitles As IQueryable(Of String) = From te As TitleEntity In ctx.TitleEntities
						 Where te.Model IsNot Nothing AndAlso te.Model <> String.Empty
						 Select te.Model

				Dim distinctModelCodes As List(Of String) = qryModels.Union(qryModelsFromTitles).ToList

				Dim qryModelInfo As IEnumerable(Of StringValueComboBoxItem) _
						= From modelCode In distinctModelCodes
						  Group Join model In ctx.TitleModelEntities
						  On modelCode Equals model.Code
								Into foundModels = Group
						  From foundModel In foundModels.DefaultIfEmpty
						  Select New StringValueComboBoxItem With {
							.DisplayText =
								If(foundModel IsNot Nothing,
								   foundModel.Name & " - " & foundModel.Code,
								   modelCode & " - " & modelCode),
							.Value = modelCode}

				Return (From modelItem In qryModelInfo
						Order By modelItem.DisplayText).ToList

			Else


				' Only active models are listed, ordered by name.
				Return (From model As TitleModelEntity In ctx.TitleModelEntities
						Where model.Active AndAlso model.Active.Value
						Order By model.Name
						Select New StringValueComboBoxItem With {
							.Value = model.Code,
							.DisplayText = model.Name & " - " & model.Code}).ToList

			End If
		End Using

	End Function

	''' <summary>
	''' The most recent entry is taken to be the one with the highest EntryId, not the latest date.
	''' The result is Nothing when the title has no "Validated" entries.
	''' </summary>
	Public Function GetMostRecentVINValidationLogEntry(titleID As Integer) As TitleEventLogEntity

		Using ctx As New DocuProDataContext(_connectionString)
			Dim qry As IQueryable(Of TitleEventLogEntity) = (From tle In ctx.TitlesEventLogEntities
					Where tle.TitleId = titleID AndAlso tle.ActionType = VALIDATED_LOG_TITLE
					Order By tle.EntryId Descending
					Select tle).AsQueryable

			Return qry.FirstOrDefault

		End Using


	End Function

	Public Function GetProtectedVINs() As List(Of ProtectedVinEntity)
		Using ctx As New DocuProDataContext(_connectionString)
			Dim titleVINs As List(Of ProtectedVinEntity) = ctx.ProtectedVinEntities.ToList
			Return titleVINs.ToList
		End Using

	End Function

	''' <summary>
	''' A lien counts as unreleased when Released is null or False. The inner join drops any lien
	''' whose TitleId has no matching title.
	''' </summary>
	Public Function GetTitlesWithUnreleasedLiensByDocumentID(documentId As Integer) As List(Of TitleLien)

		Using ctx As New DocuProDataContext(_connectionString)


			Dim qryTitlesWithLiens As IQueryable(Of TitleLien) =
					From titleLienEntity In ctx.TitleLienEntities
					Join titleEntity In ctx.TitleEntities
					On titleLienEntity.TitleId Equals titleEntity.TitleId
					Where
						titleLienEntity.DocumentId = documentId AndAlso
						(titleLienEntity.Released Is Nothing OrElse titleLienEntity.Released = False)
					Select New TitleLien() With {
						.Amount = titleLienEntity.Amount,
						.IssueDate = titleEntity.IssueDate,
						.LienHolderInformation = titleLienEntity.LienHolder,
						.LienId = titleLienEntity.LienId,
						.Line1Info = titleLienEntity.Line1,
						.Line2Info = titleLienEntity.Line2,
						.Line3Info = titleLienEntity.Line3,
						.Line4Info = titleLienEntity.Line4,
						.Owner = titleEntity.OwnerName,
						.Released = titleLienEntity.Released,
						.TitleId = titleEntity.TitleId,
						.TitleNumber = titleEntity.Number,
						.Vin = titleEntity.VIN,
						.Year = titleEntity.Year,
						.Make = titleEntity.Make1
						}


			Return qryTitlesWithLiens.ToList
		End Using
	End Function

	Public Function GetVINTelligenceCode(titleID As Integer) As VINTelligenceReturnCodes

		Using ctx As New DocuProDataContext(_connectionString)
			' NotAvailable is returned when no title has this id. Any and SingleOrDefault each
			' send their own query to the database.
			Dim vtr As VINTelligenceReturnCodes = VINTelligenceReturnCodes.NotAvailable
			Dim qry As IQueryable(Of VINTelligenceReturnCodes) = From te As TitleEntity In ctx.TitleEntities
					 Where te.TitleId = titleID
					 Select te.VINValidationResponse

			If qry.Any = True Then
				vtr = qry.SingleOrDefault
			End If

			Return vtr

		End Using


	End Function

	''' <summary>
	''' This reports whether any title has a BrandCodeId equal to the argument.
	''' </summary>
	Public Function IsBrandCodeInUse(codeId As Integer) As Boolean
		Using ctx As New DocuProDataContext(_connectionString)
			Return (From titles In ctx.TitleEntities
					Where titles.BrandCodeId = codeId).Any
		End Using
	End Function

	''' <summary>
	''' The table comes from lookup's runtime type. The default of -1 excludes no row unless a row
	''' has Id -1. When editing, pass the row's own Id so it does not match itself.
	''' </summary>
	Public Function IsTitleLookupCodeInUse(lookup As ITitleLookup, Optional idToExclude As Integer = -1) As Boolean
		Using ctx As New DocuProDataContext(_connectionString)
			Dim table As DbSet = ctx.Set(lookup.GetType)
			Dim qry As IQueryable(Of ITitleLookup) = DirectCast(table.AsQueryable, IQueryable(Of ITitleLookup))
			qry = qry.Where(Function(x) x.Code = lookup.Code AndAlso Not x.Id = idToExclude)

			Return qry.Any

		End Using
	End Function

	''' <summary>
	''' Marks the lien as released by the given termination document.
	''' </summary>
	''' <remarks>Process is described in TRD section 4.10.3.</remarks>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
	Public Sub TerminateAndReleaseLiens(lienId As Integer, terminationDocumentId As Integer)

		' SingleOrDefault throws if more than one lien has this id. If none exists, the method
		' returns without saving anything.
		Using ctx As New DocuProDataContext(_connectionString)

			Dim tle As TitleLienEntity =
				Aggregate entity In ctx.TitleLienEntities
				Where entity.LienId = lienId
				Into SingleOrDefault

			If tle Is Nothing = False Then
				tle.Released = True
				' The release time is taken from the local clock at the moment of the call.
				tle.ReleaseDateTime = DateTime.Now
				tle.TerminationDocumentId = terminationDocumentId
				ctx.SaveChanges()
			End If

		End Using

	End Sub

	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
	Public Sub UpdateVINReturnCode(titleID As Integer, returnCode As VINTelligenceReturnCodes)

		' An unknown titleID changes nothing, and no error is raised.
		Using ctx As New DocuProDataContext(_connectionString)
			Dim title As TitleEntity =
					(From titleEntity In ctx.TitleEntities
					 Where titleEntity.TitleId = titleID
					 Select titleEntity).SingleOrDefault

			If title Is Nothing = False Then
				title.VINValidationResponse = returnCode
				ctx.SaveChanges()
			End If

		End Using
	End Sub

	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
	Public Sub UpdateTitleType(titleId As Integer, type As String)

		' Unlike UpdateVINReturnCode, this also stamps LastModDateTime with the local time when
		' the type changes.
		Using ctx As New DocuProDataContext(_connectionString)
			Dim title As TitleEntity =
					(From titleEntity In ctx.TitleEntities
					 Where titleEntity.TitleId = titleId
					 Select titleEntity).SingleOrDefault

			If title Is Nothing = False Then
				title.TypeCode = type
				title.LastModDateTime = Now
				ctx.SaveChanges()
			End If

		End Using
	End Sub

End Class
End Namespace
