Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports SoldaZa.Data
Imports DocuProCommon.Core.Attributes

Namespace DAL
''' <summary>
''' Each public method opens its own DocuProDataContext on the stored connection string, runs one
''' query or one change, and disposes the context before returning. No entity stays tracked between
''' calls, and any entity handed back is no longer attached to a context. Lookups built on
''' SingleOrDefault return Nothing or 0 when no row matches and throw when more than one row
''' matches.
''' </summary>
Public Class ERecordingDal

    ''' <summary>
    ''' Used by GetPendingTaskCount so that only packages whose StatusID equals 1 are counted.
    ''' </summary>
    Private Const ACTIVE_STATUS_ID As Integer = 1

    ''' <summary>
    ''' Set once by either constructor and passed to every DocuProDataContext this class creates.
    ''' </summary>
    Private ReadOnly _connectionString As String

    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.Constructor)>
    Public Sub New()
        ' Takes the primary connection string from the project settings.
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.Constructor)>
    Public Sub New(connectionString As String)
        ' The string is stored unchecked and is used by every later call.
        _connectionString = connectionString
    End Sub
    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
    Public Sub AddEPackageRejection(ePackageRejection As EPackageRejectionEntity)
        Using context As New DocuProDataContext(_connectionString)
            context.EPackageRejectionEntities.Add(ePackageRejection)
            context.SaveChanges()
        End Using
    End Sub
    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DatabaseInsert)>
    Public Sub AddERejectionReason(reason As ERejectionReason)

        Using context As New DocuProDataContext(_connectionString)

            ' Only SortOrder, Active and Reason are copied into the new entity, and the id is left
            ' for the database to assign.
            Dim newReasonEntity As New ERejectionReasonEntity()
            newReasonEntity.SortOrder = reason.SortOrder
            newReasonEntity.Active = reason.Active
            newReasonEntity.Reason = reason.Reason

            context.ERejectionReasonEntities.Add(newReasonEntity)
            context.SaveChanges()

            ' After SaveChanges the entity carries the generated key, which is copied back to the
            ' caller's object. If the database assigns 12, reason.ERejectionReasonId becomes 12,
            ' so this must stay after the save.
            reason.ERejectionReasonId = newReasonEntity.ERejectionReasonId


        End Using
    End Sub
    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DatabaseInsert)>
    Public Sub AddEVendor(vendor As EVendor)

        Using context As New DocuProDataContext(_connectionString)

            ' Seven fields are copied. EVendorID is not copied in but is read back from the saved
            ' entity at the end.
            Dim evendorEntity As New EVendorEntity()
            evendorEntity.CustomerID = vendor.CustomerID
            evendorEntity.Password = vendor.Password
            evendorEntity.PaymentType = vendor.PaymentType
            evendorEntity.Username = vendor.Username
            evendorEntity.VendorCode = vendor.VendorCode
            evendorEntity.VendorName = vendor.VendorName
            evendorEntity.IsG2GVendor = vendor.IsG2GVendor

            context.EVendorEntities.Add(evendorEntity)
            context.SaveChanges()

            vendor.EVendorID = evendorEntity.EVendorID
        End Using
    End Sub
    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DatabaseDelete)>
    Public Sub DeleteERejectionReason(eRejectionReasonId As Integer)

        Using context As New DocuProDataContext(_connectionString)
            ' An id that matches no row gives Nothing, so deleting an unknown id does nothing and
            ' raises no error. This method does not call IsERejectionReasonUsedOnEPackage itself.
            Dim removeEntity = (From err In context.ERejectionReasonEntities
                                Where err.ERejectionReasonId = eRejectionReasonId
                                Select err).SingleOrDefault()
            If removeEntity IsNot Nothing Then
                context.ERejectionReasonEntities.Remove(removeEntity)
                context.SaveChanges()
            End If

        End Using
    End Sub
    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DatabaseDelete)>
    Public Sub DeleteEVendor(eVendorID As Integer)
        Using context As New DocuProDataContext(_connectionString)


            ' An unknown id is a silent no-op, and IsVendorUsedInAnyPackages is not consulted
            ' here.
            Dim removeEntity = (From eVendorEntity In context.EVendorEntities
                                Where eVendorEntity.EVendorID = eVendorID
                                Select eVendorEntity).SingleOrDefault()
            If removeEntity IsNot Nothing Then
                context.EVendorEntities.Remove(removeEntity)
                context.SaveChanges()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Returns True when another vendor already has this code. vendorIdToIgnore skips the vendor
    ''' being edited so it does not clash with itself. If vendor 5 keeps its code "ABC", row 5 is
    ''' skipped and the result is True only if a different row holds "ABC". For a new vendor, pass
    ''' an id that matches no row.
    ''' </summary>
    Public Function DoesEVendorCodeExist(vendorCode As String, vendorIdToIgnore As Integer) As Boolean
        Using context As New DocuProDataContext(_connectionString)

            ' The condition is translated to SQL, so the string comparison follows the database's
            ' collation rather than .NET string rules.
            Dim result = (From ve In context.EVendorEntities
                          Where ve.VendorCode = vendorCode _
                          And ve.EVendorID <> vendorIdToIgnore
                          Select ve.EVendorID).Any()
            Return result


        End Using
    End Function

    ''' <summary>
    ''' Same duplicate check as DoesEVendorCodeExist, but on VendorName.
    ''' </summary>
    Public Function DoesEVendorNameExist(vendorName As String, vendorIdToIgnore As Integer) As Boolean
        Using context As New DocuProDataContext(_connectionString)

            Dim result = (From ve In context.EVendorEntities
                          Where ve.VendorName = vendorName _
                          And ve.EVendorID <> vendorIdToIgnore
                          Select ve.EVendorID).Any()
            Return result


        End Using
    End Function

    ''' <summary>
    ''' With FirstOrDefault and no ordering, a code shared by several vendors yields whichever row
    ''' the database returns first. An unknown code yields Nothing.
    ''' </summary>
    Public Function GetEVendorByCode(vendorCode As String) As EVendorEntity
        Using context As New DocuProDataContext(_connectionString)


            Dim result = (From ve In context.EVendorEntities
                          Where ve.VendorCode = vendorCode
                          Select ve).FirstOrDefault()
            Return result


        End Using
    End Function

    Public Function GetEVendorID(vendorCode As String) As Integer
        Using context As New DocuProDataContext(_connectionString)

            ' An unknown code returns 0, the default of the Integer projection, so callers must
            ' treat 0 as "not found".
            Dim result = (From ve In context.EVendorEntities
                          Where ve.VendorCode = vendorCode
                          Select ve.EVendorID).FirstOrDefault()
            Return result


        End Using
    End Function
    Public Function GetEVendorName(vendorCode As String) As String
        Using context As New DocuProDataContext(_connectionString)

            ' Returns Nothing when no vendor has the code.
            Dim result = (From ve In context.EVendorEntities
                          Where ve.VendorCode = vendorCode
                          Select ve.VendorName).FirstOrDefault()
            Return result


        End Using
    End Function
    ''' <summary>
    ''' Same duplicate rule as the code and name checks, applied to Username.
    ''' </summary>
    Public Function DoesEVendorUsernameExist(username As String, vendorIdToIgnore As Integer) As Boolean
        Using context As New DocuProDataContext(_connectionString)

            Dim result = (From ve In context.EVendorEntities
                          Where ve.Username = username _
                          And ve.EVendorID <> vendorIdToIgnore
                          Select ve.EVendorID).Any()
            Return result


        End Using
    End Function

    Public Function GetEPackageIDFromNumberAndVendor(ePackageNumber As String, eVendorID As Integer) As Long
        Using context As New DocuProDataContext(_connectionString)

            ' The package number is matched together with the vendor id, so the same number under
            ' two vendors stays separate. The result is 0 when nothing matches, and an exception
            ' when two rows match.
            Dim packageId = (From ePackage In context.EPackageEntities
                             Where ePackage.PackageNumber = ePackageNumber And ePackage.EVendorID = eVendorID
                             Select ePackage.EPackageID).SingleOrDefault()

            Return packageId

        End Using
    End Function

    Public Function GetDocumentId(packageId As Integer, sequence As Integer) As Integer
        Using context As New DocuProDataContext(_connectionString)

            ' Returns 0 when the package has no document at that sequence, and throws if two
            ' documents share the sequence.
            Dim documentId = (From epde In context.EPackageDocumentEntities
                              Where epde.EPackageID = packageId And epde.DocumentSequence = sequence
                              Select docId = epde.DocumentID).SingleOrDefault()

            Return documentId

        End Using
    End Function
    Public Function GetERejectionReasons(criteria As ERejectionReasonCriteria) As List(Of ERejectionReason)
        Using context As New DocuProDataContext(_connectionString)

            ' Active is computed inside the query. A null flag counts as active, so the result is
            ' False only for an explicit False. For example, Nothing gives True, True gives True
            ' and False gives False.
            Dim query = From re In context.ERejectionReasonEntities.OrderBy(Function(err) err.SortOrder) _
                        Select New ERejectionReason() With {
                        .Active = re.Active IsNot Nothing AndAlso re.Active.Value OrElse
                                    re.Active Is Nothing,
                        .Reason = re.Reason,
                        .SortOrder = re.SortOrder,
                        .ERejectionReasonId = re.ERejectionReasonId}
            ' criteria must not be Nothing. When IncludeInactive is False, only reasons explicitly
            ' marked inactive are dropped, because null flags already evaluate to True.
            If Not criteria.IncludeInactive Then
                query = query.Where(Function(result) result.Active)
            End If
            ' This final OrderBy sets the order of the returned list, and the Where above runs in
            ' SQL against the computed Active expression.
            Return query.OrderBy(Function(result) result.SortOrder).ToList()
        End Using
    End Function

    Public Function GetEVendorList() As List(Of EVendor)
        Using context As New DocuProDataContext(_connectionString)

            ' The inner join leaves out any vendor whose CustomerID matches no customer row.
            ' RetypePassword is filled from the same stored password, so the two always agree on a
            ' loaded vendor. A PaymentType that is empty after trimming is reported as "Charge";
            ' for example, "  " becomes "Charge".
            Dim result = (From eve In context.EVendorEntities
                          Join ce In context.CustomerEntities On eve.CustomerID Equals ce.CustomerId
                          Order By eve.VendorName
                          Select New EVendor() With {.Password = eve.Password,
                          .RetypePassword = eve.Password,
                          .Username = eve.Username,
                          .CustomerID = eve.CustomerID,
                          .CustomerName = ce.Name,
                          .EVendorID = eve.EVendorID,
                          .IsG2GVendor = eve.IsG2GVendor,
                          .PaymentType = If(eve.PaymentType.Trim() = String.Empty, "Charge", eve.PaymentType),
                          .VendorName = eve.VendorName, .VendorCode = eve.VendorCode}).ToList()
            Return result

        End Using
    End Function
    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
    Public Function GetPriorRejection(packageNumber As String) As String
        Using context As New DocuProDataContext(_connectionString)
            ' Matches on package number only, across all vendors, and uses the first row the
            ' database returns. Gives Nothing when the package is missing or has no prior number
            ' recorded.
            Dim priorRejection As String = (From packages In context.EPackageEntities
                                            Where packages.PackageNumber = packageNumber
                                            Select packages.PriorPackageNumber).FirstOrDefault()
            Return priorRejection
        End Using
    End Function

    Public Function GetRejectedByUser(ePackageId As Integer) As String
        Using context As New DocuProDataContext(_connectionString)
            ' Finds the user name on the package's history row with StatusID 4. The inner join
            ' drops rows whose user no longer exists. More than one such row makes SingleOrDefault
            ' throw.
            Dim username = (From eph In context.EPackageHistoryEntities
                            Join ue In context.UserEntities On eph.UserID Equals ue.UserId
                            Where eph.ePackageID = ePackageId And eph.StatusID = 4
                            Select rejectedByName = ue.UserName).SingleOrDefault()
            Return username
        End Using
    End Function

    Public Function GetPackageId(packageNumber As String, vendorCode As String) As Integer
        Using context As New DocuProDataContext(_connectionString)
            ' Resolves the vendor code through a join on vendors instead of taking an id. Returns
            ' 0 when no package matches.
            Dim packageID = (From epe In context.EPackageEntities
                             Join eve In context.EVendorEntities On epe.EVendorID Equals eve.EVendorID
                             Where epe.PackageNumber = packageNumber And eve.VendorCode = vendorCode
                             Select epe.EPackageID).FirstOrDefault()
            Return packageID
        End Using
    End Function

    Public Function GetPriorPackageListing(priorPackageNumber As String) As PriorPackage
        ' Declared outside the Using so the value can be returned after the context is disposed.
        Dim Result As PriorPackage = Nothing
        Using context As New DocuProDataContext(_connectionString)

            ' Each package row pairs with each of its StatusID 4 history rows, and FirstOrDefault
            ' keeps one pairing. Its DateTime becomes RejectedOn. Rejections with a null
            ' DocumentSequence get sequence 0 in the nested list. The result is Nothing when the
            ' package has no such history row.
            Result = (From packages In context.EPackageEntities
                          Join history In context.EPackageHistoryEntities
                          On packages.EPackageID Equals history.ePackageID
                          Where history.StatusID = 4 And
                          packages.PackageNumber = priorPackageNumber
                          Select New PriorPackage() With {.PackageNumber = packages.PackageNumber,
                          .RejectedOn = CDate(history.DateTime),
                          .Details = history.Details,
                          .PriorPackageNumber = packages.PriorPackageNumber,
                          .QDocumentRejections = (From rejects In context.EPackageRejectionEntities
                                                  Where rejects.EPackageId = packages.EPackageID
                                                  Select New DocumentRejection() With {.DocumentSequence = If(rejects.DocumentSequence Is Nothing, 0, rejects.DocumentSequence.Value),
                                                  .RejectedReason = rejects.ERejectionText})}).FirstOrDefault()

        End Using
        Return Result
    End Function

    Public Function GetTempERecordingDocumentField(ePackageId As Integer, sequence As Integer, field As ERecordingDocTempFieldTypes) As TemporaryERecordingDocumentFieldEntity

        Using context As New DocuProDataContext(_connectionString)

            ' The enum argument is compared by its underlying value. A key matching no row returns
            ' Nothing. SaveTemporaryERecordingDocumentField keeps one row per package, sequence
            ' and field, so SingleOrDefault stays valid.
            Dim result = (From tempField In context.TemporaryERecordingDocumentFieldEntities
                          Where tempField.EPackageId = ePackageId _
                          And tempField.SequenceNumber = sequence _
                          And tempField.ERecordingDocTempFieldID = field
                          Select tempField).SingleOrDefault()


            Return result


        End Using
    End Function

    Public Function GetUserAddedPagesForDocument(packageNumber As String, documentSequence As Integer, imageType As eRecordingImageTypes, eVendorID As Integer) As String

        Using context As New DocuProDataContext(_connectionString)

            ' The image is located through its package number, vendor, document sequence and image
            ' type. Returns Nothing when no image row matches, and throws when more than one does.
            Dim result = (From epie In context.EPackageImageEntities
                          Join ep In context.EPackageEntities On epie.EPackageId Equals ep.EPackageID
                          Where ep.PackageNumber = packageNumber _
                          And ep.EVendorID = eVendorID _
                          And epie.DocumentSequence = documentSequence _
                          And epie.ImageType = imageType
                          Select epie.UserAddedPages).SingleOrDefault()

            Return result


        End Using
    End Function

    Public Function IsERejectionReasonUsedOnEPackage(reasonId As Integer) As Boolean
        Using context As New DocuProDataContext(_connectionString)

            ' True when any package rejection refers to the reason. DeleteERejectionReason does
            ' not make this check itself.
            Dim result = (From epre In context.EPackageRejectionEntities
                          Where epre.ERejectionReasonId = reasonId
                          Select epre.Id).Any()


            Return result


        End Using
    End Function

    Public Function IsRejectionReasonSortUsed(sortOrder As Integer, reasonIdToIgnore As Integer) As Boolean
        Using context As New DocuProDataContext(_connectionString)

            ' AndAlso short-circuits, so .Value is read only when SortOrder has a value, and
            ' reasons with no sort order never count as a clash. With sortOrder 3 and
            ' reasonIdToIgnore 7, the result is True only if a reason other than 7 has SortOrder
            ' 3.
            Dim result = (From err In context.ERejectionReasonEntities
                          Where err.SortOrder IsNot Nothing AndAlso err.SortOrder.Value = sortOrder AndAlso err.ERejectionReasonId <> reasonIdToIgnore
                          Select err.ERejectionReasonId).Any()


            Return result


        End Using
    End Function
    Public Function IsEVendorCodeValid(vendorCode As String) As Boolean
        Using context As New DocuProDataContext(_connectionString)

            ' Plain existence test with no id exclusion, unlike DoesEVendorCodeExist.
            Dim result = (From eve In context.EVendorEntities
                          Where eve.VendorCode = vendorCode
                          Select eve.EVendorID).Any()


            Return result


        End Using
    End Function

    Public Function IsVendorUsedInAnyPackages(eVendorID As Integer) As Boolean
        Using context As New DocuProDataContext(_connectionString)

            ' True when any package points at this vendor, whatever its status.
            Dim result = (From epe In context.EPackageEntities
                          Where epe.EVendorID = eVendorID
                          Select epe.EPackageID).Any()

            Return result


        End Using
    End Function

    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
    Public Sub RemovePackageImages(ePackageNumber As String, ignoreNewPackages As Boolean)
        Using context As New DocuProDataContext(_connectionString)

            ' No vendor filter is applied, so images of every package with this number are
            ' selected, whichever vendor owns the package.
            Dim query = From epie In context.EPackageImageEntities
                        Join epe In context.EPackageEntities On epie.EPackageId Equals epe.EPackageID
                        Where epe.PackageNumber = ePackageNumber
                        Select Image = epie, Status = epe.StatusID


            ' With the flag set, images whose package has StatusID 1 are kept. The filter is added
            ' before ToList so it runs in SQL.
            If ignoreNewPackages Then query = query.Where(Function(item) item.Status <> 1)

            ' The images come from this same context and are therefore tracked, which RemoveRange
            ' needs. When nothing matches, the list is empty and SaveChanges deletes nothing.
            Dim packageImages As List(Of EPackageImageEntity) = query.Select(Function(item) item.Image).ToList()


            context.EPackageImageEntities.RemoveRange(packageImages)
            context.SaveChanges()

        End Using
    End Sub

    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DatabaseUpdate)>
    Public Sub SaveTemporaryERecordingDocumentField(temporaryERecordingDocumentFieldEntity As TemporaryERecordingDocumentFieldEntity)

        Using context As New DocuProDataContext(_connectionString)

            ' Upsert keyed on package, sequence and field type, using the same key as
            ' GetTempERecordingDocumentField.
            Dim existing As TemporaryERecordingDocumentFieldEntity = (From field In context.TemporaryERecordingDocumentFieldEntities
                                                                      Where field.EPackageId = temporaryERecordingDocumentFieldEntity.EPackageId _
                                                                      And field.SequenceNumber = temporaryERecordingDocumentFieldEntity.SequenceNumber _
                                                                      And field.ERecordingDocTempFieldID = temporaryERecordingDocumentFieldEntity.ERecordingDocTempFieldID
                                                                      Select field).SingleOrDefault()

            If existing IsNot Nothing Then
                ' Only FieldValue is copied onto the existing row, and any other values on the
                ' passed entity are ignored.
                existing.FieldValue = temporaryERecordingDocumentFieldEntity.FieldValue
                context.SaveChanges()
            Else
                ' No match, so the caller's own object is inserted with its values as given.
                context.TemporaryERecordingDocumentFieldEntities.Add(temporaryERecordingDocumentFieldEntity)
                context.SaveChanges()
            End If


        End Using
    End Sub

    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DatabaseUpdate)>
    Public Sub UpdateERejectionReason(reason As ERejectionReason)

        Using context As New DocuProDataContext(_connectionString)

            ' An unknown id is silently ignored, and unlike AddERejectionReason nothing is written
            ' back to the caller's object.
            Dim updateEntity = (From err In context.ERejectionReasonEntities
                                Where err.ERejectionReasonId = reason.ERejectionReasonId
                                Select err).SingleOrDefault()
            If updateEntity IsNot Nothing Then
                updateEntity.SortOrder = reason.SortOrder
                updateEntity.Active = reason.Active
                updateEntity.Reason = reason.Reason
                context.SaveChanges()
            End If

        End Using
    End Sub

    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DatabaseUpdate)>
    Public Sub UpdateEVendor(vendor As EVendor)
        Using context As New DocuProDataContext(_connectionString)

            ' All seven editable fields are overwritten, Password included, and an unknown vendor
            ' id leaves the database unchanged.
            Dim updateEntity = (From eVendorEntity In context.EVendorEntities
                                Where eVendorEntity.EVendorID = vendor.EVendorID
                                Select eVendorEntity).SingleOrDefault()
            If updateEntity IsNot Nothing Then
                updateEntity.CustomerID = vendor.CustomerID
                updateEntity.Password = vendor.Password
                updateEntity.PaymentType = vendor.PaymentType
                updateEntity.Username = vendor.Username
                updateEntity.VendorCode = vendor.VendorCode
                updateEntity.VendorName = vendor.VendorName
                updateEntity.IsG2GVendor = vendor.IsG2GVendor
                context.SaveChanges()
            End If

        End Using
    End Sub

    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
    Public Sub UpdatePackageStatus(ePackageID As Integer, statusId As Integer)

        Using context As New DocuProDataContext(_connectionString)

            ' The new status is written as given, with no check of its value or of the package's
            ' current status. A missing package is a no-op.
            Dim updateEntity As EPackageEntity = (From epe In context.EPackageEntities
                                                  Where epe.EPackageID = ePackageID
                                                  Select epe).SingleOrDefault()
            If updateEntity IsNot Nothing Then
                updateEntity.StatusID = statusId
                context.SaveChanges()
            End If

        End Using

    End Sub
    Public Function GetPendingTaskCount(workflowTaskId As Integer) As Integer

        Using context As New DocuProDataContext(_connectionString)

            ' WorkflowTaskID is nullable, hence the cast to Integer?. Packages with no task never
            ' match. Only packages whose status equals ACTIVE_STATUS_ID are counted.
            Dim pendingCount As Integer = (From ePackages In context.EPackageEntities
                                       Where ePackages.WorkflowTaskID = CType(workflowTaskId, Integer?) And
                                       ePackages.StatusID = ACTIVE_STATUS_ID).Count()

            Return pendingCount

        End Using

    End Function

    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DatabaseAccess)>
    Public Sub UpdateG2GFields(packageNumber As String, vendorId As Integer, originalImageName As String)

        Using context As New DocuProDataContext(_connectionString)

            ' The package is found by number and vendor together. If it exists, it is flagged
            ' IsGovToGov and gets the original image file name. A missing package changes nothing,
            ' and two matching packages make SingleOrDefault throw.
            Dim updateEntity As EPackageEntity = (From epe In context.EPackageEntities
                                                  Where epe.PackageNumber = packageNumber AndAlso
                                                  epe.EVendorID = vendorId
                                                  Select epe).SingleOrDefault()
            If updateEntity IsNot Nothing Then
                updateEntity.IsGovToGov = True
                updateEntity.GovToGovePackageFileName = originalImageName
                context.SaveChanges()
            End If

        End Using

    End Sub


End Class
End Namespace
