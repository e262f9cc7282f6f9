' Reads and writes revenue accounts and account groups through the Entity Framework context
' DocuProDataContext. Each public method opens its own context from the stored connection string,
' does one unit of work and disposes it, so no entity stays tracked between calls and the
' connection string is the only shared state. Add and update methods copy fields from the Account
' and AccountGroup objects onto entities before saving; the Add methods write the generated key
' back onto the object passed in. The Is…Used and DoesSortExist checks search for a duplicate name
' or sort value while skipping one ID, which lets callers validate an edit without the record
' clashing with itself. The lookup methods build combo-box items, entity lists or group details,
' and GetAccountGroup also calls GetAccountEntities to fill in the group's accounts.
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.Lookups
Imports SoldaZa.Data
Imports MoreLinq
Imports System.Data.Entity
Imports DocuProCommon.Enums


Namespace DAL

    Public Class AccountDal

        ''' <summary>
        ''' Set once by a constructor and passed to every DocuProDataContext this class creates.
        ''' </summary>
        Private ReadOnly _connectionString As String

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.CannotTestReference)>
        Public Sub New()
            ' The parameterless form reads the connection string from the application's
            ' PrimaryConnectionString setting.
            _connectionString = My.Settings.PrimaryConnectionString
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.CannotTestReference)>
        Public Sub New(ByVal connectionString As String)
            Me._connectionString = connectionString
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AllTestedInDatabaseController)>
        Public Sub AddAccount(ByVal account As Account)
            Dim accountEntity As New AccountEntity
            Using db As New DocuProDataContext(_connectionString)
                accountEntity.AccountNumber = account.AccountNumber
                accountEntity.AccountType = account.RevenueAccountType
                accountEntity.Name = account.Name
                accountEntity.SortOrder = account.SortOrder
                accountEntity.Active = account.Active
                accountEntity.GroupId = account.AccountGroupId
                db.AccountEntities.Add(accountEntity)
                db.SaveChanges()
            End Using
            ' Entity Framework fills in the store-generated key during SaveChanges, so the
            ' caller's Account gets its new ID only after this method returns.
            account.AccountId = accountEntity.AccountId
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UnableToTestDeleteInDatabase)>
        Public Sub DeleteAccount(ByVal accountId As Integer)
            Using db As New DocuProDataContext(_connectionString)
                ' SingleOrDefault returns Nothing when no row matches, and the method then does
                ' nothing; it throws only if more than one row has the ID.
                Dim account As AccountEntity = db.AccountEntities.SingleOrDefault(Function(a) a.AccountId = accountId)
                If account IsNot Nothing Then
                    db.AccountEntities.Remove(account)
                    db.SaveChanges()
                End If
            End Using
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UnableToTestCallsDatabase)>
        Public Sub UpdateAccount(ByVal accountEntity As AccountEntity)
            Using db As New DocuProDataContext(_connectionString)
                db.AccountEntities.Attach(accountEntity)
                db.Entry(accountEntity).State = EntityState.Modified
                db.SaveChanges()
            End Using
        End Sub

        ''' <summary>
        ''' Loads the current row and copies the editable fields onto it, so only changed columns
        ''' are saved. An unknown AccountId is ignored without any error.
        ''' </summary>
        Public Sub UpdateAccount(ByVal account As Account)
            Using db As New DocuProDataContext(_connectionString)
                Dim accountEntity = (From ae In db.AccountEntities Where ae.AccountId = account.AccountId).SingleOrDefault
                If accountEntity IsNot Nothing Then
                    accountEntity.AccountNumber = account.AccountNumber
                    accountEntity.AccountType = account.RevenueAccountType
                    accountEntity.Active = account.Active
                    accountEntity.Name = account.Name
                    accountEntity.SortOrder = account.SortOrder
                    accountEntity.GroupId = account.AccountGroupId
                    db.SaveChanges()
                End If
            End Using
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AllTestedInDatabaseController)>
        Public Function AddAccountGroup(ByVal accountGroup As AccountGroup) As Integer
            Dim accountGroupEntity As New AccountGroupEntity
            Using db As New DocuProDataContext(_connectionString)
                accountGroupEntity.Description = accountGroup.Description
                accountGroupEntity.ReportName = accountGroup.ReportName
                accountGroupEntity.Sort = accountGroup.SortOrder.Value
                db.AccountGroupEntities.Add(accountGroupEntity)
                db.SaveChanges()
                accountGroup.AccountGroupId = accountGroupEntity.Id
            End Using
            Return accountGroupEntity.Id
        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UnableToTestDeleteInDatabase)>
        Public Sub DeleteAccountGroup(ByVal accountGroupID As Integer)
            ' A missing ID is ignored. Accounts whose GroupId points at this group are not changed
            ' here.
            Using db As New DocuProDataContext(_connectionString)
                Dim accountGroupEntity As AccountGroupEntity = db.AccountGroupEntities.SingleOrDefault(Function(a) a.Id = accountGroupID)
                If accountGroupEntity IsNot Nothing Then
                    db.AccountGroupEntities.Remove(accountGroupEntity)
                    db.SaveChanges()
                End If
            End Using
        End Sub

        Public Function DoAnyAccountGroupsExist() As Boolean
            Using db As New DocuProDataContext(_connectionString)
                Return db.AccountGroupEntities.Any()
            End Using
        End Function

        ''' <summary>
        ''' Returns True when some other account already uses this sort order. For example, if
        ''' account 3 has SortOrder 10, a call with (10, 3) returns False and a call with (10, 5)
        ''' returns True. The matching rows are loaded into a list and then counted.
        ''' </summary>
        Public Function DoesSortExist(ByVal sortOrderToCheck As Integer, ByVal accountIdToIgnore As Integer) As Boolean
            Using db As New DocuProDataContext(_connectionString)
                Dim accountList = (From accountEntity As AccountEntity In db.AccountEntities
                                   Where accountEntity.SortOrder = sortOrderToCheck And accountEntity.AccountId <> accountIdToIgnore
                                   Select accountEntity).ToList
                Return accountList.Count > 0
            End Using
        End Function

        Public Function GetAccountsCount() As Integer
            Using db As New DocuProDataContext(_connectionString)
                Return (From accountEntity In db.AccountEntities Select accountEntity.AccountId).Count
            End Using
        End Function

        ''' <summary>
        ''' True when any fee item or any transaction refers to the account. The check runs one Any
        ''' query against each table.
        ''' </summary>
        Public Function IsAccountAssociated(ByVal accountId As Integer) As Boolean
            Using db As New DocuProDataContext(_connectionString)
                Return db.FeeItemEntities.Any(Function(fi) fi.AccountId = accountId) _
                    Or
                    db.TransactionEntities.Any(Function(t) t.AccountId = accountId)
            End Using
        End Function

        ''' <summary>
        ''' This works like DoesSortExist but compares the account name, using equality as the
        ''' database evaluates it. Pass the edited account's ID to ignore, or an ID that no row has
        ''' when checking a new account.
        ''' </summary>
        Public Function IsAccountNameUsed(ByVal accountNameToCheck As String, ByVal accountIdToIgnore As Integer) As Boolean
            Using db As New DocuProDataContext(_connectionString)
                Dim accountList = (From accountEntity As AccountEntity In db.AccountEntities
                                   Where accountEntity.Name = accountNameToCheck And accountEntity.AccountId <> accountIdToIgnore
                                   Select accountEntity.Name).ToList
                Return accountList.Count > 0
            End Using
        End Function

        ''' <summary>
        ''' The group's uniqueness check compares ReportName, not Description.
        ''' </summary>
        Public Function IsAccountGroupNameUsed(ByVal accountGroupNameToCheck As String, ByVal accountGroupIdToIgnore As Integer) As Boolean
            Using db As New DocuProDataContext(_connectionString)
                Dim accountList = (From accountGroupEntity As AccountGroupEntity In db.AccountGroupEntities
                                   Where accountGroupEntity.ReportName = accountGroupNameToCheck And accountGroupEntity.Id <> accountGroupIdToIgnore
                                   Select accountGroupEntity.ReportName).ToList
                Return accountList.Count > 0
            End Using
        End Function

        ''' <summary>
        ''' This checks AccountGroupEntity.Sort, the column that GetAccountGroupsForSelection and
        ''' GetAllAccountGroups order by.
        ''' </summary>
        Public Function IsAccountGroupSortUsed(ByVal sortToCheck As Integer, ByVal accountGroupIdToIgnore As Integer) As Boolean
            Using db As New DocuProDataContext(_connectionString)
                Dim accountGroupList = (From accountGroupEntity As AccountGroupEntity In db.AccountGroupEntities
                                        Where accountGroupEntity.Sort = sortToCheck And accountGroupEntity.Id <> accountGroupIdToIgnore
                                        Select accountGroupEntity.ReportName).ToList
                Return accountGroupList.Count > 0
            End Using
        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UnableToTestCallsDatabase)>
        Public Sub UpdateAccountGroup(ByVal accountGroup As AccountGroup)
            Using db As New DocuProDataContext(_connectionString)
                Dim accountGroupEntity = (From age In db.AccountGroupEntities Where age.Id = accountGroup.AccountGroupId).SingleOrDefault
                If accountGroupEntity IsNot Nothing Then
                    accountGroupEntity.ReportName = accountGroup.ReportName
                    accountGroupEntity.Description = accountGroup.Description
                    accountGroupEntity.Sort = accountGroup.SortOrder.Value
                    db.SaveChanges()
                End If
            End Using
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UnableToTestCallsDatabase)>
        Public Sub UpdateAccountGroupIdForAccount(ByVal accountId As Integer, ByVal accountGroupId As Integer)
            Using db As New DocuProDataContext(_connectionString)
                Dim account = (From acct In db.AccountEntities Where acct.AccountId = accountId).SingleOrDefault
                If account IsNot Nothing Then
                    account.GroupId = accountGroupId
                    db.SaveChanges()
                End If
            End Using
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UnableToTestCallsDatabase)>
        Public Sub ClearAccountGroupId(ByVal accountId As Integer)
            Using db As New DocuProDataContext(_connectionString)
                Dim account = (From acct In db.AccountEntities Where acct.AccountId = accountId).SingleOrDefault
                If account IsNot Nothing Then
                    account.GroupId = Nothing
                    db.SaveChanges()
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Builds a query that the database runs only when ToList is called at the end. Each
        ''' optional filter adds a Where clause to firstQuery, so the filters combine with AND.
        ''' </summary>
        Public Function GetAccountsForSelection(ByVal accountCriteria As AccountCriteria) As List(Of StandardComboBoxItem)
            Dim resultList As List(Of StandardComboBoxItem)
            Using db As New DocuProDataContext(_connectionString)
                Dim firstQuery = (From accountEntity As AccountEntity In db.AccountEntities Order By accountEntity.Name
                                  Select accountEntity.Active,
                                  DisplayText = accountEntity.Name,
                                  Type = accountEntity.AccountType,
                                  Value = accountEntity.AccountId,
                                  accountEntity.GroupId)
                ' When IncludeInactive is False, rows with Active = True or Active = Nothing are
                ' kept and only rows explicitly False are dropped. When it is True or unset, no
                ' filter is added.
                If accountCriteria.IncludeInactive.HasValue Then
                    If (accountCriteria.IncludeInactive.HasValue And Not (accountCriteria.IncludeInactive.Value)) Then
                        firstQuery = From result In firstQuery Where (result.Active.HasValue AndAlso result.Active) OrElse Not result.Active.HasValue
                    End If
                End If
                If accountCriteria.RevenueAccountTypeFilter.HasValue Then
                    If accountCriteria.RevenueAccountTypeFilter.HasValue Then
                        ' When set, this keeps only accounts of the given revenue account type.
                        firstQuery = From result In firstQuery Where result.Type = accountCriteria.RevenueAccountTypeFilter.Value
                    End If
                End If
                ' This is a left outer join: Group Join followed by DefaultIfEmpty keeps accounts
                ' with no matching group. A grouped account shows as "Parking (Fees)" when its
                ' group's ReportName is "Fees"; an ungrouped account shows just "Parking".
                If accountCriteria.IncludeAccountGroupInName Then
                    firstQuery = From result In firstQuery
                                 Group Join age In db.AccountGroupEntities
                                 On result.GroupId Equals age.Id
                                 Into foundGroup = Group
                                 From age In foundGroup.DefaultIfEmpty
                                 Select result.Active, DisplayText = If(age IsNot Nothing, result.DisplayText & " (" & age.ReportName & ")", result.DisplayText), result.Type, result.Value, result.GroupId
                End If
                ' The final sort is on the display text after any group suffix has been added, and
                ' only the text and AccountId are kept for each item.
                resultList = (From result In firstQuery
                              Select item = New StandardComboBoxItem With {.DisplayText = result.DisplayText, .Value = result.Value}
                              Order By item.DisplayText).ToList
            End Using
            Return resultList
        End Function

        Public Function GetAccountGroupsForSelection() As List(Of StandardComboBoxItem)
            Dim resultList As List(Of StandardComboBoxItem)
            Using db As New DocuProDataContext(_connectionString)
                ' Groups are listed in their Sort order, not alphabetically. Each item shows the
                ' group's ReportName and holds its Id as the value.
                Dim firstQuery = (From accountGroupEntity As AccountGroupEntity In db.AccountGroupEntities Order By accountGroupEntity.Sort
                                 Select New StandardComboBoxItem With {.DisplayText = accountGroupEntity.ReportName, .Value = accountGroupEntity.Id})
                resultList = firstQuery.ToList
            End Using
            Return resultList
        End Function

        Public Function GetAccountEntities(ByVal criteria As AccountCriteria) As List(Of AccountEntity)
            Dim resultList As List(Of AccountEntity)
            Using db As New DocuProDataContext(_connectionString)
                ' Results come in account SortOrder order. A filter is added only for each
                ' criteria value that is set.
                Dim firstQuery As IQueryable(Of AccountEntity) = (From accountEntity In db.AccountEntities Order By accountEntity.SortOrder Select accountEntity)
                If criteria.RevenueAccountTypeFilter.HasValue Then
                    firstQuery = From account In firstQuery Where account.AccountType = criteria.RevenueAccountTypeFilter
                End If
                If criteria.AccountGroupID.HasValue Then
                    ' Matching GroupId against the group ID excludes ungrouped accounts.
                    firstQuery = From account In firstQuery Where account.GroupId = criteria.AccountGroupID
                End If
                resultList = firstQuery.ToList
            End Using
            Return resultList
        End Function

        Public Function GetAccountGroup(ByVal accountGroupId As Integer) As AccountGroup
            ' Nothing is returned when no group has the ID.
            Dim firstQuery As IQueryable(Of AccountGroup)
            Dim result As AccountGroup
            Using db As New DocuProDataContext(_connectionString)
                firstQuery = (From accountGroupEntity In db.AccountGroupEntities Where accountGroupEntity.Id = accountGroupId _
                              Select New AccountGroup With _
                              {
                                  .ReportName = accountGroupEntity.ReportName,
                                  .AccountGroupId = accountGroupEntity.Id,
                                  .Description = accountGroupEntity.Description,
                                  .SortOrder = accountGroupEntity.Sort
                              })
                result = firstQuery.SingleOrDefault()
            End Using
            ' The first context is already disposed at this point. The accounts are loaded through
            ' GetAccountEntities, which opens its own context and returns them in SortOrder.
            If result IsNot Nothing Then
                Dim criteria As New AccountCriteria With {.AccountGroupID = accountGroupId}
                ' MyClass makes the call use this class's own GetAccountEntities, even if a
                ' derived class overrides it.
                Dim accountEntityList = MyClass.GetAccountEntities(criteria)
                For Each ae In accountEntityList
                    ' Only the ID and name of each account are copied into the group's
                    ' AssociatedRevenueAccounts list.
                    result.AssociatedRevenueAccounts.Add(New AccountLite With {.AccountId = ae.AccountId, .Name = ae.Name})
                Next
            End If
            Return result
        End Function

        Public Function GetAccountGroupAssociatedAccountsList() As List(Of AssociatedAccount)
            ' Returns every account, sorted by name, with its GroupId placed in
            ' AssociatedObjectId. Accounts without a group are included as well.
            Dim resultList As List(Of AssociatedAccount)
            Using db As New DocuProDataContext(_connectionString)
                Dim firstQuery = (From accountEntity As AccountEntity In db.AccountEntities Order By accountEntity.Name
                                  Select New AssociatedAccount With _
                                    {
                                        .AssociatedObjectId = accountEntity.GroupId,
                                        .AccountId = accountEntity.AccountId,
                                        .AccountName = accountEntity.Name,
                                        .AccountNumber = accountEntity.AccountNumber
                                    })
                resultList = firstQuery.ToList()
            End Using
            Return resultList
        End Function

        Public Function GetAccountGroupNameForAccount(ByVal accountId As Integer) As String
            ' Returns an empty string, not Nothing, when the account does not exist or has no
            ' group.
            Dim result = String.Empty
            Using db As New DocuProDataContext(_connectionString)
                ' An inner join, so an account whose GroupId matches no group yields no row.
                Dim firstQuery = (From ae In db.AccountEntities Join age In db.AccountGroupEntities On ae.GroupId Equals age.Id _
                                  Where ae.AccountId = accountId _
                                  Select age.ReportName)
                ' Any and SingleOrDefault each send their own query to the database.
                ' SingleOrDefault throws if the join produces more than one row.
                If firstQuery.Any Then
                    result = firstQuery.SingleOrDefault()
                End If
            End Using
            Return result
        End Function

        Public Function GetAccountIdsAssociatedToAccountGroup(ByVal accountGroupId As Integer) As List(Of Integer)
            Dim resultList As List(Of Integer)
            Using db As New DocuProDataContext(_connectionString)
                ' The returned IDs are in account SortOrder order, and an empty list means the
                ' group has no accounts.
                Dim firstQuery = (From accountEntity In db.AccountEntities
                                 Where accountEntity.GroupId = accountGroupId
                                 Order By accountEntity.SortOrder
                                 Select accountEntity.AccountId)
                resultList = firstQuery.ToList()
            End Using
            Return resultList
        End Function

        Public Function GetAllAccountGroups() As List(Of AccountGroupEntity)
            Dim resultList As List(Of AccountGroupEntity)
            Using db As New DocuProDataContext(_connectionString)
                ' Returns full group entities in Sort order. They are detached once the context is
                ' disposed, so changes made to them are not saved unless they are passed to an
                ' update method.
                Dim firstQuery = (From accountGroupEntity In db.AccountGroupEntities Order By accountGroupEntity.Sort
                             Select accountGroupEntity)
                resultList = firstQuery.ToList()
            End Using
            Return resultList
        End Function

    End Class

End Namespace
