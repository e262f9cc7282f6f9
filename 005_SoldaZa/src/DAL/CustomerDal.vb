Imports System.Data.Entity
Imports System.Linq.Expressions
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Criteria
Imports DocuProCommon.DTO
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.Lookups
Imports SoldaZa.Data

Namespace DAL
''' <summary>
''' Reads and writes customer records, customer-to-group links and a few figures derived from
''' receipts and user email entries. Every public method opens its own DocuProDataContext from the
''' stored connection string, runs one unit of work and disposes the context, so calls need no set
''' order and share no state beyond that string. Writes of a whole customer go through
''' _TranslateCustomerDTOToEntity, which is used by both AddCustomer and UpdateCustomer. Lookups
''' shape rows into StandardComboBoxItem, EmailAddress or CustomerLookup objects, while GetById and
''' GetAuthenticatedCustomer hand back CustomerEntity objects from a context that is already
''' disposed.
''' </summary>
Public Class CustomerDal

#Region "Fields"

    ''' <summary>
    ''' Set once by a constructor and read by every method to build a fresh data context, so
    ''' changing it after construction is not possible.
    ''' </summary>
    Dim _connectionString As String

#End Region

#Region "Constructors"

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ExceptionCannotBeCaused)>
    Sub New()

        ' The parameterless form takes the connection string from the application settings.
        _connectionString = My.Settings.PrimaryConnectionString

    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ExceptionCannotBeCaused)>
    Sub New(connectionString As String)

        ' Lets a caller point the class at another database.
        Me._connectionString = connectionString

    End Sub

#End Region

#Region "Properties"


#End Region

#Region "Methods"

#Region "Public Methods"

    ''' <summary>
    ''' Maps the DTO onto a new entity, inserts it and then copies the entity's CustomerId back onto
    ''' the caller's DTO. The key is read only after SaveChanges, so the caller gets the value the
    ''' save assigned.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.OutOfMemoryExceptionCannotBeCaused)>
    Public Sub AddCustomer(customer As Customer)

        'Initialize
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Create
            Dim customerEntity As CustomerEntity = New CustomerEntity()

            'Translate
            _TranslateCustomerDTOToEntity(customer, customerEntity)

            'Add
            dataContext.CustomerEntities.Add(customerEntity)

            'Save
            dataContext.SaveChanges()

            'Update DTO
            customer.CustomerId = customerEntity.CustomerId

        End Using

    End Sub

    ''' <summary>
    ''' Inserts one link row between a customer and a group. No check for an existing identical link
    ''' is made here.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.OutOfMemoryExceptionCannotBeCaused)>
    Public Sub AddCustomerGroup(customerId As Integer, groupId As Integer)

        'Initialize
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Create
            Dim customerGroupEntity As CustomerGroupEntity = New CustomerGroupEntity()
            customerGroupEntity.CustomerID = customerId
            customerGroupEntity.GroupID = groupId

            'Add
            dataContext.CustomerGroupEntities.Add(customerGroupEntity)

            'Save
            dataContext.SaveChanges()

        End Using

    End Sub

    ''' <summary>
    ''' Loads every customer whose default return method equals the given id, sets that default to
    ''' Nothing and saves all of them in a single SaveChanges. If no customer matches, nothing
    ''' changes. GetNumberOfCustomersUsingReturnMethodAsDefault counts the same rows.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseUpdateOnly)>
    Public Sub ClearDefaultReturnMethodForSpecificMethod(returnMethodID As Integer)

        'Initialize
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Get entities
            Dim query As IQueryable(Of CustomerEntity) = From ce As CustomerEntity In dataContext.CustomerEntities Where ce.ReturnMethodID = returnMethodID Select ce

            'Update
            For Each customer As CustomerEntity In query.ToList

                'Update
                customer.ReturnMethodID = Nothing

            Next

            'Save
            dataContext.SaveChanges()

        End Using

    End Sub

    ''' <summary>
    ''' Works like ClearDefaultReturnMethodForSpecificMethod, but for SourceTypeID.
    ''' GetNumberOfCustomersUsingSourceAsDefault counts the same rows.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseUpdateOnly)>
    Public Sub ClearDefaultSourceTypeForSpecificSource(sourceID As Integer)

        'Initialize
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Get entities
            Dim query As IQueryable(Of CustomerEntity) = From ce As CustomerEntity In dataContext.CustomerEntities Where ce.SourceTypeID = sourceID Select ce

            'Update
            For Each customer As CustomerEntity In query.ToList

                'Update
                customer.SourceTypeID = Nothing

            Next

            'Save
            dataContext.SaveChanges()

        End Using

    End Sub

    ''' <summary>
    ''' SingleOrDefault means a missing id is a silent no-op. More than one row with the id would
    ''' throw. No document or receipt links are checked here.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccessOnly)>
    Public Sub DeleteCustomer(customerId As Integer)

        'Initialize
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Delete
            Dim customerToDelete As CustomerEntity = (From customerEntity As CustomerEntity In dataContext.CustomerEntities Where customerEntity.CustomerId = customerId Select customerEntity).SingleOrDefault

            'Remove
            If customerToDelete IsNot Nothing Then
                ' Remove only marks the entity; the delete reaches the database on the SaveChanges
                ' below.
                dataContext.CustomerEntities.Remove(customerToDelete)

                'Save
                dataContext.SaveChanges()
            End If

        End Using

    End Sub

    ''' <summary>
    ''' Finds the link by both ids, so removing a customer from one group leaves its other group
    ''' links alone. A missing link is ignored.
    ''' </summary>
    Public Sub DeleteCustomerGroup(customerId As Integer, groupId As Integer)

        'Initialize
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Delete
            Dim customerGroupToDelete As CustomerGroupEntity = (From customerGroupEntity As CustomerGroupEntity In dataContext.CustomerGroupEntities Where customerGroupEntity.CustomerID = customerId And customerGroupEntity.GroupID = groupId Select customerGroupEntity).SingleOrDefault

            'Remove
            If customerGroupToDelete IsNot Nothing Then
                dataContext.CustomerGroupEntities.Remove(customerGroupToDelete)

                'Save
                dataContext.SaveChanges()
            End If

        End Using

    End Sub

    Public Function GetAllCustomerEmailAddresses() As List(Of EmailAddress)

        'Declare
        Dim query As IQueryable(Of EmailAddress)
        Dim emailAddresses As List(Of EmailAddress)

        'Initialize
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Get
            query = From customer As CustomerEntity In dataContext.CustomerEntities
                    Where customer.EMail <> "" AndAlso customer.EMail IsNot Nothing
                    Select New EmailAddress() With {
                        .DisplayText = customer.EMail.ToLower.Trim & " (" & customer.Name & ")",
                        .EmailAddress = customer.EMail.ToLower.Trim
                    }

            ' ToList runs the query while the context is still open.
            emailAddresses = query.ToList

        End Using

        'Return
        Return emailAddresses

    End Function

    ''' <summary>
    ''' Builds combo items sorted by SelectionName, with backslashes and slashes in the display text
    ''' turned into hyphens. A null IsActive, Debit or Credit counts as False, so a customer with no
    ''' IsActive value is treated as inactive. criteria must not be Nothing.
    ''' </summary>
    Public Function GetCustomerDropDownItems(criteria As CustomerCriteria) As List(Of StandardComboBoxItem)

        'Declare
        Dim standardComboBoxItems As List(Of StandardComboBoxItem)

        'Initialize
        Using datacontext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Get
            Dim customerQuery As IQueryable(Of CustomerEntity) = From customer As CustomerEntity In datacontext.CustomerEntities Order By customer.SelectionName

            'Select
            Dim finalQuery = From customer As CustomerEntity In customerQuery
                             Select DisplayText = customer.SelectionName.Replace("\", "-").Replace("/", "-"), customer.CustomerId, Active = (customer.IsActive.HasValue AndAlso customer.IsActive.Value), Debit = (customer.Debit.HasValue AndAlso customer.Debit.Value), Credit = (customer.Credit.HasValue AndAlso customer.Credit.Value)

            ' Inactive customers are dropped unless the caller asks for them.
            If Not criteria.IncludeInactiveCustomers Then
                finalQuery = finalQuery.Where(Function(temp) temp.Active)
            End If

            ' The credit/debit filter and the cash filter below are mutually exclusive, so if both
            ' flags are set no rows are left.
            If criteria.OnlyCreditOrDebitCustomers Then
                finalQuery = finalQuery.Where(Function(customer) customer.Debit OrElse customer.Credit)
            End If

            If criteria.OnlyCashCustomers Then
                finalQuery = finalQuery.Where(Function(customer) Not customer.Debit AndAlso Not customer.Credit)
            End If

            ' When a group is given, an inner join on the link table keeps only that group's
            ' members and re-sorts by the cleaned display text.
            If criteria.CustomerGroupFilter.HasValue Then
                finalQuery = From r In finalQuery
                             Join g In datacontext.CustomerGroupEntities On r.CustomerId Equals g.CustomerID
                             Where g.GroupID = criteria.CustomerGroupFilter.Value
                             Order By r.DisplayText
                             Select r
            End If

            ' The final projection runs as one query, so all chosen filters are applied in the
            ' database.
            standardComboBoxItems = finalQuery.Select(Function(result) New StandardComboBoxItem() With {
                                                       .DisplayText = result.DisplayText,
                                                       .Value = result.CustomerId
                                                      }
                                                    ).ToList()

        End Using

        'Return
        Return standardComboBoxItems

    End Function

    ''' <summary>
    ''' Passes back balance as decimal
    ''' </summary>
    Public Function GetCustomerBalance(customerId As Integer, asOfDate As DateTime) As Decimal

        'Declare
        Dim balance As Decimal

        'Initialize
        balance = 0D
        ' Balance is the sum of all qualifying non-"ROA" transaction amounts minus the sum of
        ' "ROA" amounts. A transaction qualifies when its receipt belongs to the customer, is not
        ' "Suspended", is dated up to and including asOfDate, the transaction is not void (a null
        ' Void counts as not void) and its payment type is not "On Account". For example, 150.00
        ' of non-ROA and 40.00 of ROA give 110.00.
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Get received on account/loan
            Dim receiptQuery = From receiptEntity In dataContext.ReceiptEntities
                               Join transactionEntity In dataContext.TransactionEntities On receiptEntity.ReceiptId Equals transactionEntity.ReceiptId
                               Where receiptEntity.CustomerId = customerId And receiptEntity.Type <> "Suspended" And (Not transactionEntity.Void.HasValue OrElse Not transactionEntity.Void.Value) And transactionEntity.PaymentType <> "On Account" And receiptEntity.ReceiptDateTime <= asOfDate
                               Select transactionEntity.Amount, transactionEntity.TransactionType
            ' Only the "ROA" rows; their total is subtracted from the balance.
            Dim rlaQuery = From result In receiptQuery Where result.TransactionType = "ROA"
            ' Sum here returns a nullable value, so an empty set gives Nothing rather than
            ' throwing. Each Sum runs its own database query.
            Dim rlaSum As Decimal? = rlaQuery.Sum(Function(result) result.Amount)

            ' Every other transaction type adds to the balance.
            Dim roaQuery = From result In receiptQuery Where result.TransactionType <> "ROA"
            Dim roaSum As Decimal? = roaQuery.Sum(Function(result) result.Amount)
            ' With no non-ROA rows the balance stays at zero before the subtraction, so a customer
            ' with only ROA payments has a negative balance.
            If roaSum.HasValue Then
                balance = roaSum.Value
            End If
            ' With no qualifying transactions at all, both sums are Nothing and zero is returned.
            If rlaSum.HasValue Then
                balance -= rlaSum.Value
            End If

        End Using

        'Return
        Return balance

    End Function

    ''' <summary>
    ''' Looks up the SelectionName for an exact Name match. If no customer or more than one customer
    ''' has that name, the name passed in is returned unchanged.
    ''' </summary>
    Public Function GetSelectionNameFromCustomerName(customerName As String) As String

        'Declare
        Dim query As IQueryable(Of String)
        Dim results As List(Of String)
        Dim selectionName As String

        'Initialize
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Get
            query = From ce As CustomerEntity In dataContext.CustomerEntities
                    Where ce.Name = customerName
                    Select customerSelectionName = ce.SelectionName

            ' The list is materialised so that the count check can tell a single match from none
            ' or several.
            results = query.ToList

            ' For example, two customers both named "Smith" make the answer ambiguous, so "Smith"
            ' itself is returned.
            If results.Count = 0 OrElse results.Count > 1 Then
                selectionName = customerName
            Else
                ' A single match gives that customer's stored SelectionName, which can be Nothing
                ' if the column is empty.
                selectionName = results(0)
            End If

        End Using

        'Return
        Return selectionName

    End Function

    ''' <summary>
    ''' Lists every group, ordered by name, with the group id as the item value.
    ''' </summary>
    Public Function GetGroupsForSelection() As List(Of StandardComboBoxItem)

        'Declare
        Dim query As IQueryable(Of StandardComboBoxItem)
        Dim standardComboBoxItems As List(Of StandardComboBoxItem)

        'Initialize
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Get entities
            Dim ge As IQueryable(Of GroupEntity) = From groupEntity As GroupEntity In dataContext.GroupEntities Order By groupEntity.Name

            'Select
            query = From groupEntity As GroupEntity In ge
                             Select New StandardComboBoxItem() With {
                                             .DisplayText = groupEntity.Name,
                                             .Value = groupEntity.GroupID
                                        }

            ' ToList runs the query before the context is disposed.
            standardComboBoxItems = query.ToList

        End Using

        'Return
        Return standardComboBoxItems

    End Function

    ''' <summary>
    ''' Returns True if at least one document row carries this customer id. A caller can use this
    ''' before deleting a customer.
    ''' </summary>
    Public Function IsCustomerAssociatedWithDocuments(customerIdToCheck As Integer) As Boolean

        'Declare
        Dim query As IQueryable(Of Integer?)
        Dim associatedWithDocuments As Boolean

        'Initialize
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Check
            query = From documentEntity As DocuProCommon.Entities.DocumentEntity In dataContext.DocumentEntities
                    Where documentEntity.CustomerId = customerIdToCheck
                    Select documentEntity.CustomerId

            ' Any stops at the first match instead of counting every row.
            associatedWithDocuments = query.Any

        End Using

        'Return
        Return associatedWithDocuments

    End Function

    ''' <summary>
    ''' Same check as for documents, but against receipts.
    ''' </summary>
    Public Function IsCustomerAssociatedWithReceipts(customerIdToCheck As Integer) As Boolean

        'Declare
        Dim query As IQueryable(Of Integer?)
        Dim associatedWithReceipts As Boolean

        'Initialize
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Check
            query = From receiptEntity As DocuProCommon.Entities.ReceiptEntity In dataContext.ReceiptEntities
                    Where receiptEntity.CustomerId = customerIdToCheck
                    Select receiptEntity.CustomerId

            ' Any is translated to an existence test in the database.
            associatedWithReceipts = query.Any

        End Using

        'Return
        Return associatedWithReceipts

    End Function

    ''' <summary>
    ''' True when another customer already has exactly this name. Passing the customer's own id lets
    ''' an edit keep its current name without a false clash.
    ''' </summary>
    Public Function IsCustomerNameUsed(customerNameToCheck As String, customerIdToExclude As Integer) As Boolean

        'Declare
        Dim query As IQueryable(Of CustomerEntity)
        Dim customerNameUsed As Boolean

        'Initialize
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Set up
            query = From customerEntity As CustomerEntity In dataContext.CustomerEntities
                    Where customerEntity.Name = customerNameToCheck And customerEntity.CustomerId <> customerIdToExclude

            'Get
            customerNameUsed = query.Any

        End Using

        'Return
        Return customerNameUsed

    End Function

    ''' <summary>
    ''' Same rule as IsCustomerNameUsed, but for SelectionName, which is the key shown in the
    ''' drop-down lists.
    ''' </summary>
    Public Function IsCustomerSelectionNameUsed(selectionNameToCheck As String, customerIdToExclude As Integer) As Boolean

        'Declare
        Dim query As IQueryable(Of CustomerEntity)
        Dim selectionNameUsed As Boolean

        'Initialize
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Set up
            query = From customerEntity As CustomerEntity In dataContext.CustomerEntities
                    Where customerEntity.SelectionName = selectionNameToCheck And customerEntity.CustomerId <> customerIdToExclude

            'Get
            selectionNameUsed = query.Any

        End Using

        'Return
        Return selectionNameUsed

    End Function

    ''' <summary>
    ''' Counts customers whose default return method is the given id, for example to report how many
    ''' would be cleared by ClearDefaultReturnMethodForSpecificMethod.
    ''' </summary>
    Public Function GetNumberOfCustomersUsingReturnMethodAsDefault(returnMethodID As Integer) As Integer

        'Declare
        Dim query As IQueryable(Of Integer)
        Dim numberOfCustomers As Integer

        'Initialize
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Get
            query = From customerEntity As CustomerEntity In dataContext.CustomerEntities
                    Where customerEntity.ReturnMethodID = returnMethodID
                    Select customerEntity.CustomerId

            'Assign
            numberOfCustomers = query.Count

        End Using

        'Return
        Return numberOfCustomers

    End Function


    ''' <summary>
    ''' Returns the number of customers using this source as their default source
    ''' </summary>
    Public Function GetNumberOfCustomersUsingSourceAsDefault(sourceId As Integer) As Integer

        'Declare
        Dim query As IQueryable(Of Integer)
        ' Counts only the customer ids, so the count runs in the database without loading
        ' entities.
        Dim numberOfCustomers As Integer

        'Initialize
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Get
            query = From customerEntity As CustomerEntity In dataContext.CustomerEntities
                    Where customerEntity.SourceTypeID = sourceId
                    Select customerEntity.CustomerId

            'Assign
            numberOfCustomers = query.Count

        End Using

        'Return
        Return numberOfCustomers

    End Function

    ''' <summary>
    ''' Overwrites every mapped field of the stored customer with the DTO's values. An id that
    ''' matches no row is ignored without error.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseUpdateOnly)>
    Public Sub UpdateCustomer(customer As Customer)

        'Initialize
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Read
            Dim customerToUpdate As CustomerEntity = (From customerEntity As CustomerEntity In dataContext.CustomerEntities Where customerEntity.CustomerId = customer.CustomerId Select customerEntity).SingleOrDefault

            'Update
            If customerToUpdate IsNot Nothing Then
                ' The entity is tracked by this context, so changing its properties is enough for
                ' SaveChanges to write them. CustomerId is not part of the mapping, so the key
                ' never changes.
                _TranslateCustomerDTOToEntity(customer, customerToUpdate)
                dataContext.SaveChanges()
            End If

        End Using

    End Sub

    ''' <summary>
    ''' Builds the email lookup list for one user. It holds each customer with an email, with that
    ''' user's last-used date where the user has a stored entry for the same address. It then adds
    ''' the user's stored addresses that match no customer, with an empty name. The result is
    ''' ordered by address.
    ''' </summary>
    Public Function GetCustomerLookup(userId As Integer) As List(Of CustomerLookup)

        'Declare
        Dim query As IQueryable(Of CustomerLookup)
        ' Holds the user's own addresses that no customer uses, so Union does not list them twice.
        Dim queryDistinct As IQueryable(Of CustomerLookup)
        Dim customerLookups As List(Of CustomerLookup)

        'Initialize
        Using dataContext As DocuProDataContext = New DocuProDataContext(_connectionString)

            'Get
            query = From customers As CustomerEntity In dataContext.CustomerEntities
                    From userEmails As UserEmailAddressEntity In dataContext.UserEmailAddressEntities.Where(Function(emails) emails.EmailAddress = customers.EMail And emails.UserID = userId).DefaultIfEmpty()
                    Where customers.EMail & "" <> ""
                    Select New CustomerLookup() With {
                        .EmailAddress = customers.EMail,
                        .LastUsedDate = If(userEmails IsNot Nothing, userEmails.LastUsedDateTime, Nothing),
                        .Name = customers.Name
                    }
            ' The Not Any subquery removes addresses already covered by the customer part. Rows
            ' from here therefore differ from that part by address, not just by name.
            queryDistinct = From userEmails As UserEmailAddressEntity In dataContext.UserEmailAddressEntities
                            Where userEmails.UserID = userId And Not query.Where(Function(customers) customers.EmailAddress = userEmails.EmailAddress).Any()
                            Select New CustomerLookup() With {
                                .EmailAddress = userEmails.EmailAddress,
                                .LastUsedDate = userEmails.LastUsedDateTime,
                                .Name = ""
                            }

            ' Union also drops exact duplicate rows, such as two customers with the same email and
            ' name. OrderBy then sorts the combined set by address.
            customerLookups = query.Union(queryDistinct).OrderBy(Function(customer) customer.EmailAddress).ToList

        End Using

        'Return
        Return customerLookups

    End Function

    ''' <summary>
    ''' Returns the first customer with the id, or Nothing. The entity comes from a context disposed
    ''' on return, so only its already loaded values are available.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NothingToVerify)>
    Public Function GetById(customerId As Integer) As CustomerEntity

        Using context As DocuProDataContext = New DocuProDataContext(_connectionString)

            ' Return inside Using still disposes the context before the caller receives the
            ' entity.
            Return (From customers In context.CustomerEntities Where customers.CustomerId = customerId).FirstOrDefault

        End Using

    End Function

    ''' <summary>
    ''' Returns the first customer whose EMail and Password columns equal the arguments exactly and
    ''' whose IsActive is set and True. Otherwise it returns Nothing.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NothingToVerify)>
    Public Function GetAuthenticatedCustomer(email As String, password As String) As CustomerEntity

        Using context As DocuProDataContext = New DocuProDataContext(_connectionString)

            ' Customers with a null IsActive are treated as inactive and never returned.
            Return (From customers In context.CustomerEntities Where customers.EMail = email And customers.Password = password And (customers.IsActive IsNot Nothing AndAlso customers.IsActive)).FirstOrDefault

        End Using

    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Copies DTO fields onto the entity one by one. It never touches CustomerId, so it works both
    ''' for a new entity in AddCustomer and for a loaded one in UpdateCustomer.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.MappingOnly)>
    Private Sub _TranslateCustomerDTOToEntity(customer As Customer, entity As CustomerEntity)

        'Copy
        entity.AccountType = customer.AccountType
        entity.AddressLine1 = customer.AddressLine1
        entity.AddressLine2 = customer.AddressLine2
        entity.City = customer.City
        entity.Contact = customer.Contact
        entity.Credit = customer.Credit
        entity.Debit = customer.Debit
        entity.EMail = customer.EMail
        entity.EmailReceipts = customer.EmailReceipts
        entity.ExternalId = customer.ExternalId
        entity.Fax = customer.Fax
        entity.IsActive = customer.IsActive
        entity.Limit = customer.Limit
        entity.Name = customer.Name
        entity.Notes = customer.Notes
        entity.Phone = customer.Phone
        entity.PrintReturnLabels = customer.PrintReturnLabels
        ' The DTO's default return method and default source are stored in ReturnMethodID and
        ' SourceTypeID, the columns the clear and count methods query.
        entity.ReturnMethodID = customer.DefaultReturnMethodID
        entity.SourceTypeID = customer.DefaultSourceID
        entity.State = customer.State
        entity.Zip = customer.Zip
        entity.Password = customer.Password
        entity.SelectionName = customer.SelectionName

    End Sub

#End Region

#End Region

End Class
End Namespace
