' Archives packages and writes their history through SQL providers. ArchivePackage stores the
' package archive and deletes the package's stored XML only after the store succeeds; otherwise it
' throws. The status-based CreateHistoricalRecord builds a record for the current user, fills in
' status-specific details text, and hands it to the record overload, which writes it through
' HistorySqlProvider.
Namespace DataAccess.Entity

	Friend Class HistoryProvider

		Inherits APackageHistoryProvider
		''' <summary>
		''' Archives the package.
		''' </summary>
		Public Overrides Function ArchivePackage(package As IRequestPackage) As Domain.PackageFileArchive

			Dim archive = New Domain.PackageFileArchive(package)

			Dim result = archive.Store()
			' Store reports success as a string, and only the exact value "True" counts. Deleting
			' the XML after this check keeps it in place whenever storing fails.
			If result = "True" Then
				Dim sqlProvider = New Sql.PackageXmlSqlProvider()
				sqlProvider.DeletePackagesXml(package)

				Return archive
			Else
				Throw New ApplicationException("An Error occurred in the Archiving of the package with id: " & package.ePackageId)
			End If
		End Function

		Friend Overrides Sub RemoveHistoryForPackage(package As IRequestPackage)
			Dim provider = New Sql.HistorySqlProvider
			provider.DeleteHistoryForPackage(package)
		End Sub
		Public Overrides Sub CreateHistoricalRecord(record As IHistoricalRecord)
			Dim provider = New Sql.HistorySqlProvider
			provider.CreateRecord(record)
		End Sub

		''' <summary>
		''' Shared, so callers can write a record without an instance. It writes the same way as
		''' CreateHistoricalRecord(record).
		''' </summary>
		Public Shared Sub SaveHistoricalRecord(record As IHistoricalRecord)
			Dim provider = New Sql.HistorySqlProvider
			provider.CreateRecord(record)
		End Sub

		Public Overrides Sub CreateHistoricalRecord(package As IRequestPackage, status As TypeDefinition.StatusType)
			Dim record = New Domain.HistoricalRecord With {.ePackageId = package.ePackageId, .StatusId = CInt(status),
														   .UserId = Manager.DocuProUser.UserID}

			' The status chooses the details text. For example, Rejected gives "ePackage was
			' rejected by <current user's full name> from <record's workstation>."
			Select Case status
				Case TypeDefinition.StatusType.Received
					record.Details = String.Format("ePackage was received from {0}.", GetSubmittersName(package))
				Case TypeDefinition.StatusType.Accepted
					record.Details = String.Format("ePackage was accepted and recorded into Document Pro by {0} from {1}.", Manager.DocuProUser.FullName, record.Workstation)
				Case TypeDefinition.StatusType.Rejected
					record.Details = String.Format("ePackage was rejected by {0} from {1}.", Manager.DocuProUser.FullName, record.Workstation)
				Case TypeDefinition.StatusType.ErrorOnReceive
					record.Details = String.Format("ePackage contained an error. Current User:{0} | Workstation: {1}.", Manager.DocuProUser.FullName, record.Workstation)
				Case TypeDefinition.StatusType.Reset
					record.Details = String.Format("ePackage was reset by {0} from {1}.", Manager.DocuProUser.FullName, record.Workstation)

				' Any other status falls back to the package number and the package's current
				' status description.
				Case Else
					record.Details = String.Format("ePackage details: #{0}, Status: {1}.", package.PackageNumber, package.Status.Description.ToString)

			End Select

			Me.CreateHistoricalRecord(record)
		End Sub

		''' <summary>
		''' Returns the vendor name when the submitting party's code finds a vendor. A missing party
		''' or an unknown code gives "Unknown Submitter".
		''' </summary>
		Private Function GetSubmittersName(package As IRequestPackage)
			If (package.SubmittingParty IsNot Nothing) Then
				Dim lookupVendor = Repository.Vendors.GetVendor(package.SubmittingParty.Code)
				If (lookupVendor IsNot Nothing) Then Return lookupVendor.Name
			End If
			Return "Unknown Submitter"
		End Function
	End Class


End Namespace
