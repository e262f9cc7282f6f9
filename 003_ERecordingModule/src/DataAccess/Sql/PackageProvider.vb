' Saves e-recording request packages to the ePackage table and drives the related writes for
' images, taxes, history, XML and rejections through the shared Repository objects. SaveNewPackage
' first validates the package, then inserts its row to get an ePackageId, and only after that
' writes the child rows that need that id. SavePackage resaves an existing package and takes a
' different path depending on its status. Insert and update both build their parameters in
' GetPackageParameters, so the package needs a non-zero submitting party id, a status and a
' requesting party.
Imports System.Data
Imports System.Data.SqlTypes
Imports ERecordingModule.Domain
Imports Utilities.Extensions
Namespace DataAccess.Sql
    Friend Class PackageProvider
        Inherits ADataHelper

        ''' <summary>
        ''' Accepted or Rejected packages are archived first, and that archive is passed to the XML
        ''' file save, which is followed by a history entry. Any other status updates the ePackage
        ''' row directly. In both cases, images and taxes are then resaved for each document.
        ''' </summary>
        Public Function SavePackage(package As IRequestPackage) As Boolean
            If package.ePackageId > 0 Then
                Dim packageStatus = package.Status.Description
                If packageStatus = TypeDefinition.StatusType.Accepted Or packageStatus = TypeDefinition.StatusType.Rejected Then
                    Dim archive As ERecordingModule.Domain.PackageFileArchive = ERecordingModule.DataAccess.Sql.Repository.History.ArchivePackage(package)

                    ERecordingModule.DataAccess.Sql.Repository.Packages.SaveXmlFileInformation(package, archive)

                    ERecordingModule.DataAccess.Sql.Repository.History.CreateHistoricalRecord(package, packageStatus)
                Else
                    ChangePackage(package)
                End If
                For Each document As IERecordDocument In package.FindDocuments
                    For Each image As IEmbeddedDocument In document.EmbeddedFile.DocumentImages

                        Repository.Images.SaveImage(image)
                    Next
                    Repository.Taxes.UpdateTaxes(document, package.ePackageId)
                    ' The public trust tax is charged only for documents with a non-zero Id.
                    ' SaveNewPackage, by contrast, charges it for every document.
                    If Not document.Id = 0 Then Repository.Taxes.ChargePublicTrustTax(document, package.ePackageId)
                Next

                ' Rejections are written only when the status has errors. An empty error list
                ' leaves any stored rejections untouched.
                If package.Status.Errors.Count > 0 Then
                    Repository.Rejections.SavePackageRejections(package, package.Status)
                End If
                Return True
            Else
                ' An ePackageId of zero or less means the row was never inserted, so resaving is
                ' refused with an exception.
                Throw New InvalidOperationException("Packages must have an existing ePackageId to be resaved. Use SaveNewPackage instead.")
            End If
        End Function

        Public Function SaveNewPackage(package As IRequestPackage) As Boolean
            ' Any validation message makes the method return False before anything is written. The
            ' messages themselves are not passed back to the caller.
            Dim validationErrors As List(Of String) = ValidatePackage(package)
            If validationErrors.Count = 0 Then
                ' The status is set to Received before the queue manager is initialized and before
                ' the insert, so both receive the package with that status.
                package.Status.Description = TypeDefinition.StatusType.Received
                Repository.Workflows.InitializeQueueManagerForPackage(package)
                Dim packageId As Integer = InsertPackage(package)
                ' The new identity is copied onto the package because the XML, image, tax and
                ' history writes below all key on it.
                package.ePackageId = packageId

                SavePackageXML(packageId, package.OriginalXmlRequest)

                For Each document As IERecordDocument In package.FindDocuments
                    For Each image As IEmbeddedDocument In document.EmbeddedFile.DocumentImages
                        Dim temp As IEmbeddedDocument = image
                        ' Each image's bytes are produced from its encoded file. The image is then
                        ' stamped with the new package id and its document's sequence, which ties
                        ' the stored image to this package and document.
                        temp.Image = temp.EncodedFile.AsArray
                        temp.ePackageId = packageId
                        temp.DocumentSequence = document.Sequence

                        Repository.Images.SaveImage(temp)
                    Next

                    ' Taxes are inserted only when a deed or mortgage tax is present, so a
                    ' document with neither gets no tax row here.
                    If document.Taxes.DeedTax IsNot Nothing Or document.Taxes.MortgageTax IsNot Nothing Then
                        Repository.Taxes.InsertTaxes(document, package.ePackageId)
                    End If

                    Repository.Taxes.ChargePublicTrustTax(document, package.ePackageId)
                Next

                Repository.History.CreateHistoricalRecord(package, TypeDefinition.StatusType.Received)
                Return True
            Else
                Return False
            End If
        End Function

        Public Function SaveXmlFileInformation(package As IRequestPackage) As Boolean
            ChangePackage(package)
            Return True
        End Function
        Friend Function CountPackagesNotCheckedOut(userId As Integer) As Integer
            ' The WHERE condition on UserWorkflowTasks.UserID keeps only packages whose workflow
            ' task belongs to the user. Packages listed in Checkouts under the ePackage item type
            ' are excluded. That item type is concatenated into the SQL as its integer value.
            Dim count As Integer = GetSingleItemQuery(Of Integer)("SELECT Count(*) as Count FROM ePackage LEFT JOIN UserWorkflowTasks on ePackage.WorkflowTaskID = UserWorkflowTasks.TaskID WHERE UserWorkflowTasks.UserID = @UserID AND ePackage.ePackageID NOT IN (Select ItemID from Checkouts where Checkouts.ItemType = " & CInt(CheckoutItemTypes.EPackageRow) & ")", New Parameter("@UserID", DbType.Int32, userId))
            Return count
        End Function

        Friend Sub RemovePackage(package As IRequestPackage)
            ' Only the ePackage row is deleted here. The ePackageXML and ePackageRejections rows
            ' have their own delete methods.
            Delete("DELETE FROM ePackage WHERE ePackageID = @ePackageID", New List(Of IDbDataParameter) From {New Parameter("@ePackageID", package.ePackageId)})
        End Sub

        Protected Function InsertPackage(package As IRequestPackage) As Integer
            Dim packageid As Integer = Insert(Of Integer)("INSERT INTO ePackage (eVendorID, StatusID, PackageNumber, SubmitterName, DateTimeReceived, XMLRelativePath, XMLFileName, WorkflowTaskID, ContactName, ContactType, ContactValue, DocumentCount) VALUES (@eVendorID,@StatusID,@PackageNumber,@SubmitterName, @DateTimeReceived,@XMLRelativePath,@XMLFileName, @WorkflowTaskID,@ContactName,@ContactType,@ContactValue, @DocumentCount) SELECT SCOPE_IDENTITY()",
                                                   GetPackageParameters(package))
            Return packageid
        End Function

        Protected Function ChangePackage(package As IRequestPackage) As Boolean
            ' Every column is overwritten, so unset fields take GetPackageParameters' defaults.
            ' For example, a missing DateTimeOf writes Date.Now into DateTimeReceived.
            Update("UPDATE ePackage SET eVendorID = @eVendorID, StatusID = @StatusID, PackageNumber = @PackageNumber, SubmitterName = @SubmitterName, DateTimeReceived = @DateTimeReceived, WorkflowTaskID = @WorkflowTaskID, XMLRelativePath = @XMLRelativePath, XMLFileName = @XMLFileName, ContactName = @ContactName, ContactType = @ContactType, ContactValue = @ContactValue, DocumentCount = @DocumentCount WHERE ePackageID = @ePackageID",
                   GetPackageParameters(package))
        End Function

        Protected Function SavePackageXML(ePackageId As Integer, xml As String) As Boolean
            Dim params As New List(Of IDbDataParameter)
            params.Add(New Parameter("@ePackageID", DbType.Int32, ePackageId))
            params.Add(New Parameter("@FullXML", DbType.String, xml))

            ' True when the insert returns a positive identity for the new ePackageXML row.
            Dim rowsId As Integer = Insert(Of Integer)("INSERT INTO ePackageXML (ePackageID, FullXML) VALUES (@ePackageID, @FullXML) SELECT SCOPE_IDENTITY()", params)
            Return rowsId > 0
        End Function

        ''' <summary>
        ''' Each of the five required parts that is Nothing adds one message, so an empty list means
        ''' the package may be inserted.
        ''' </summary>
        Private Function ValidatePackage(package As IRequestPackage) As List(Of String)
            Dim rules As New List(Of String)
            If package.SubmittingParty Is Nothing Then rules.Add("Submitting Party is null")
            If package.RequestingParty Is Nothing Then rules.Add("Requesting Party is null")
            If package.ReceivingParty Is Nothing Then rules.Add("Receiving Party is null")
            If package.Status Is Nothing Then rules.Add("Status of Request is null")
            If package.Package Is Nothing Then rules.Add("Package is null")
            Return rules
        End Function

        Private Function GetPackageParameters(package As IRequestPackage) As List(Of IDbDataParameter)
            ' This check runs for both inserts and updates, because the submitting party id is
            ' stored as eVendorID.
            If package.SubmittingParty.Id = 0 Then
                Throw New InvalidConstraintException("eVendor Id must have a value")
            End If
            Dim params As New List(Of IDbDataParameter)
            params.Add(New Parameter("@ePackageID", DbType.Int32, package.ePackageId))
            params.Add(New Parameter("@eVendorID", DbType.Int32, package.SubmittingParty.Id))
            ' Descriptions that convert to zero or less are stored as 5. For example, a
            ' description converting to 3 is stored as 3, and one converting to 0 is stored as 5.
            params.Add(New Parameter("@StatusID", DbType.Int32, If(CInt(package.Status.Description) > 0, CInt(package.Status.Description), 5)))
            params.Add(New Parameter("@PackageNumber", DbType.String, If(package.Package Is Nothing, package.PackageNumber, package.Package.Number)))
            params.Add(New Parameter("@SubmitterName", DbType.String, package.SubmitterName))
            params.Add(New Parameter("@DateTimeReceived", DbType.DateTime, If(package.DateTimeOf Is Nothing, Date.Now, package.DateTimeOf.Value)))
            params.Add(New Parameter("@XMLRelativePath", DbType.String, package.XmlRelativePath))
            params.Add(New Parameter("@XMLFileName", DbType.String, package.XmlFileName))
            ' With no current queue id, SqlInt32.Null is sent, so WorkflowTaskID is written as
            ' NULL.
            params.Add(New Parameter("@WorkflowTaskID", DbType.Int32, If(package.CurrentQueueId.HasValue, package.CurrentQueueId.Value, SqlInt32.Null)))

            ' Missing contact details are stored as empty strings rather than NULL.
            ' RequestingParty itself must not be Nothing here.
            params.Add(New Parameter("@ContactName", DbType.String, If(package.RequestingParty.ContactName Is Nothing, "", package.RequestingParty.ContactName)))
            params.Add(New Parameter("@ContactType", DbType.String, If(package.RequestingParty.ContactType Is Nothing, "", package.RequestingParty.ContactType)))
            params.Add(New Parameter("@ContactValue", DbType.String, If(package.RequestingParty.ContactValue Is Nothing, "", package.RequestingParty.ContactValue)))
            params.Add(New Parameter("@DocumentCount", DbType.Int32, package.DocumentCount))

            Return params
        End Function
    End Class


End Namespace
