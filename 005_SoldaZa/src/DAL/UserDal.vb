Imports System.Data.Entity
Imports System.Linq
Imports DocuProCommon.Core.Helpers
Imports SoldaZa.Data
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Criteria
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.Lookups
Namespace DAL

    ''' <summary>
    ''' The user data access layer.
    ''' </summary>
    Partial Public Class UserDal
        ''' <summary>
        ''' The _connection string
        ''' </summary>
        Private ReadOnly _connectionString As String

        ''' <summary>
        ''' Initializes a new instance of the <see cref="UserDal"/> class.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UsesDefaultConnectionString)>
        Public Sub New()
            ' Uses the connection string from the application settings.
            _connectionString = My.Settings.PrimaryConnectionString
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="UserDal"/> class.
        ''' </summary>
        ''' <param name="connectionString">The connection string.</param>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UsesDefaultConnectionString)>
        Public Sub New(ByVal connectionString As String)
            _connectionString = connectionString
        End Sub

        ''' <summary>
        ''' Adds a user email address.
        ''' </summary>
        ''' <param name="userId">The user's internal identifier.</param>
        ''' <param name="emailAddress">The email address to add.</param>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ToFilteredOut)>
        Public Sub AddUserEmailAddress(ByVal userId As Integer, ByVal emailAddress As String)
            Using context As New DocuProDataContext(_connectionString)
                Dim addNewUserEmailAddress As New UserEmailAddressEntity
                addNewUserEmailAddress.UserID = userId
                ' Stored trimmed and lower case, which GetUserEmailAddressListing also returns. A
                ' Nothing address throws here before anything is saved.
                addNewUserEmailAddress.EmailAddress = emailAddress.Trim.ToLower
                ' Stores local time, not UTC.
                addNewUserEmailAddress.LastUsedDateTime = Now
                context.UserEmailAddressEntities.Add(addNewUserEmailAddress)
                context.SaveChanges()
            End Using
        End Sub

        ''' <summary>
        ''' Adds a user role.
        ''' </summary>
        ''' <param name="userId">The user's internal identifier.</param>
        ''' <param name="roleId">The role's internal identifier.</param>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ToFilteredOut)>
        Public Sub AddUserRole(ByVal userId As Integer, ByVal roleId As Long)
            Using context As New DocuProDataContext(_connectionString)
                Dim userRoleEntity As New UserRoleEntity
                userRoleEntity.UserId = userId
                userRoleEntity.RoleId = roleId
                ' No duplicate check is made here; DoesUserRoleExist reports whether the pair is
                ' already present.
                context.UserRoleEntities.Add(userRoleEntity)
                context.SaveChanges()
            End Using
        End Sub

        ''' <summary>
        ''' Checks whether a user and department row exists for the pair.
        ''' </summary>
        Public Function CanUserAccessDepartment(ByVal userID As Long, ByVal publicPrintingDepartment As Long) As Boolean
            Using context As New DocuProDataContext(_connectionString)
                ' Any is true for any matching user and department row, whatever
                ' IsDefaultDepartment holds.
                Return (From userDepartmentEntity In context.UserDepartmentEntities
                        Where userDepartmentEntity.UserId = userID And userDepartmentEntity.DepartmentId = publicPrintingDepartment
                        Select userDepartmentEntity.IsDefaultDepartment).Any
            End Using
        End Function

        ''' <summary>
        ''' Does the user role exist?
        ''' </summary>
        ''' <param name="userId">The user's internal identifier.</param>
        ''' <param name="roleId">The role's internal identifier.</param>
        ''' <returns>Whether the user role exists.</returns>
        Public Function DoesUserRoleExist(ByVal userId As Integer, ByVal roleId As Long) As Boolean
            Using context As New DocuProDataContext(_connectionString)
                Return (From ure In context.UserRoleEntities
                        Where ure.UserId = userId And ure.RoleId = roleId
                        Select ure).Any
            End Using
        End Function

        ''' <summary>
        ''' Determines which user is associated with the specified username.
        ''' </summary>
        ''' <returns>The UserEntity object if found, else Nothing if not found.</returns>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleDalCall)>
        Public Function GetUser(ByVal username As String) As UserEntity
            Using context As New DocuProDataContext(_connectionString)
                ' Only active users are returned. An inactive user gives Nothing, just like an
                ' unknown name.
                Return (From u In context.UserEntities Where u.UserName = username AndAlso u.Active = True).FirstOrDefault
            End Using
        End Function

        ''' <summary>
        ''' Retrieves the departments that the specified uses has access to.
        ''' </summary>
        ''' <param name="userId">The user's internal identifier.</param>
        ''' <returns>The department ids.</returns>
        Public Function GetUserDepartments(ByVal userId As Integer) As List(Of Integer)
            Dim returnList As New List(Of Integer)
            Using context As New DocuProDataContext(_connectionString)
                ' The join only drops department rows with no matching user. Active is not
                ' checked, and rows without a department are skipped.
                returnList = (From userDepartment In context.UserDepartmentEntities
                              Join user In context.UserEntities On userDepartment.UserId Equals user.UserId
                              Where userDepartment.UserId = userId And userDepartment.DepartmentId.HasValue
                              Select userDepartment.DepartmentId.Value).ToList
            End Using
            ' Never Nothing; a user with no departments gives an empty list.
            Return returnList
        End Function

        ''' <summary>
        ''' Retrieves the departments that the specified uses has access to.
        ''' </summary>
        ''' <param name="username">The username.</param>
        ''' <returns>The department ids.</returns>
        Public Function GetUserDepartments(ByVal username As String) As List(Of Integer)
            Dim returnList As New List(Of Integer)
            Using context As New DocuProDataContext(_connectionString)
                ' Both names are upper-cased so the match ignores case. There is no Distinct, so
                ' repeated rows give repeated identifiers.
                returnList = (From userDepartment In context.UserDepartmentEntities
                              Join user In context.UserEntities On userDepartment.UserId Equals user.UserId
                              Where user.UserName.ToUpper = username.ToUpper And userDepartment.DepartmentId.HasValue
                              Select userDepartment.DepartmentId.Value).ToList
            End Using
            Return returnList
        End Function

        ''' <summary>
        ''' Is the specified email address for the specified user?
        ''' </summary>
        ''' <param name="userID">The user's internal identifier.</param>
        ''' <param name="emailAddress">The user's email address.</param>
        ''' <returns>Whether the email address exists for the user.</returns>
        Public Function DoesUserEmailAddressExist(ByVal userID As Integer, ByVal emailAddress As String) As Boolean
            Using context As New DocuProDataContext(_connectionString)
                ' Only surrounding spaces are ignored. Case handling follows the database
                ' comparison.
                Return (From userEmail In context.UserEmailAddressEntities
                        Where userEmail.UserID = userID And userEmail.EmailAddress.Trim = emailAddress.Trim
                        Select userEmail.EmailAddress.Trim).Any
            End Using
        End Function

        ''' <summary>
        ''' Retrieves a list of email addresses associated with the specified user.
        ''' </summary>
        ''' <param name="userID">The user's internal identifier.</param>
        ''' <returns>The user's list of email addresses.</returns>
        Public Function GetUserEmailAddressListing(ByVal userID As Integer) As List(Of EmailAddress)
            Using context As New DocuProDataContext(_connectionString)
                Return (From userEmail In context.UserEmailAddressEntities
                        Where userEmail.UserID = userID
                        Select New EmailAddress With {.DisplayText = userEmail.EmailAddress.ToLower.Trim, .EmailAddress = userEmail.EmailAddress.ToLower.Trim}).ToList
            End Using
        End Function

        ''' <summary>
        ''' Retrieves the specified user's internal identifier.
        ''' </summary>
        ''' <param name="username">The username.</param>
        ''' <returns>The user's identifier.</returns>
        Public Function GetUserId(ByVal username As String) As Integer
            Using context As New DocuProDataContext(_connectionString)
                ' Unlike GetUser, this does not filter on Active, so inactive users still resolve.
                ' Returns 0 when no user has the name.
                Return (From u In context.UserEntities Where u.UserName = username Select u.UserId).FirstOrDefault
            End Using
        End Function

        ''' <summary>
        ''' Retrieves a list of users to add to a combobox based on the criteria.
        ''' </summary>
        ''' <param name="userCriteria">The user criteria.</param>
        ''' <returns>The list of standard combobox items.</returns>
        Public Function GetUsersForSelection(ByVal userCriteria As UserCriteria) As List(Of StandardComboBoxItem)
            Using context As New DocuProDataContext(_connectionString)
                ' Active is not filtered here, so inactive users are offered too.
                Dim returnValue = (From userEntity In context.UserEntities
                                   Select userEntity.TrackPrinting, userEntity.UserId, userEntity.UserName)
                If userCriteria.OnlyTrackingPrintsUsers Then
                    ' A null TrackPrinting counts as not tracking.
                    returnValue = returnValue.Where(Function(result) result.TrackPrinting.HasValue AndAlso result.TrackPrinting)
                End If
                ' Sorted by user name after projection. Display text and value come from the same
                ' row.
                Return (From result In returnValue Select New StandardComboBoxItem With {.DisplayText = result.UserName, .Value = result.UserId}).OrderBy(Function(result) result.DisplayText).ToList

            End Using
        End Function

        ''' <summary>
        ''' Lists active users by name, each with its roles. A user with no roles gets an empty
        ''' list.
        ''' </summary>
        Public Function GetUsersWithRoles() As List(Of UserWithRoles)
            Dim returnValue As New List(Of UserWithRoles)
            Using context As New DocuProDataContext(_connectionString)
                ' Users whose Active is null are left out along with inactive ones.
                Dim users As IQueryable(Of UserWithRoles) = (From userEntity In context.UserEntities
                                                             Where userEntity.Active.HasValue AndAlso userEntity.Active Order By userEntity.UserName
                                                             Select New UserWithRoles With {.UserId = userEntity.UserId, .Username = userEntity.UserName})
                returnValue = users.ToList

                ' Runs one role query per user, so the context must stay open until the loop ends.
                For Each i As UserWithRoles In returnValue
                    Dim roles As IQueryable(Of UserRole) = (From userRoleEntity In context.UserRoleEntities
                                                            Join roleEntity In context.RoleEntities On userRoleEntity.RoleId Equals roleEntity.RoleId
                                                            Where userRoleEntity.UserId = i.UserId
                                                            Select New UserRole With {.RoleId = roleEntity.RoleId, .RoleName = roleEntity.RoleName})
                    i.Roles = roles.ToList
                Next
            End Using

            Return returnValue
        End Function

        ''' <summary>
        ''' Is the user a Public Printing user/user regex defined for accounting purposes?
        ''' </summary>
        ''' <param name="userID">The user's internal identifier.</param>
        ''' <returns>Whether the user is a public printing user.</returns>
        Public Function IsPublicPrintingUser(ByVal userID As Long) As Boolean
            Using context As New DocuProDataContext(_connectionString)
                ' Returns False for a missing user, a user without PublicPrinting, and a public
                ' printing user whose user name is blank. SingleOrDefault throws if the identifier
                ' matches more than one row.
                Return Not String.IsNullOrWhiteSpace((From userEntity In context.UserEntities Where userEntity.UserId = userID And userEntity.PublicPrinting Select userEntity.UserName).SingleOrDefault)
            End Using
        End Function

        ''' <summary>
        ''' Is the user authorized?
        ''' </summary>
        ''' <param name="username">The username or the user's internal identifier.</param>
        ''' <param name="securityKey">The security key for which authorization is being checked.</param>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NoDatabaseCall)>
        Public Function IsUserAuthorized(ByVal username As String, ByVal securityKey As String) As Boolean
            ' A numeric string is taken as the user's identifier and converted directly, so a user
            ' name made only of digits is never looked up by name. An unknown name gives an
            ' identifier of 0.
            Dim userId As Integer = If(IsNumeric(username), username, GetUserId(username))
            Return IsUserAuthorized(userId, securityKey)
        End Function

        ''' <summary>
        ''' Is the user authorized? True when one of the user's roles holds the security key.
        ''' </summary>
        ''' <param name="userId">The user's internal identifier.</param>
        ''' <param name="securityKey">The security key for which authorization is being checked.</param>
        Public Function IsUserAuthorized(ByVal userId As Integer, ByVal securityKey As String) As Boolean
            Using context As New DocuProDataContext(_connectionString)
                Return (From userRole In context.UserRoleEntities
                        Join roleKey In context.RoleKeyEntities On userRole.RoleId Equals roleKey.RoleId
                        Where userRole.UserId = userId And roleKey.KeyId = securityKey
                        Select roleKey).Any
            End Using
        End Function

        ''' <summary>
        ''' Removes from the database the specified user's email address.
        ''' </summary>
        ''' <param name="userId">The user's internal identifier.</param>
        ''' <param name="emailAddressToRemove">The email address to remove.</param>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ManipulatesData)>
        Public Sub RemoveUserEmailAddress(ByVal userId As Integer, ByVal emailAddressToRemove As String)
            Using context As New DocuProDataContext(_connectionString)
                Dim userEmailEntity As UserEmailAddressEntity = (From emailEntity In context.UserEmailAddressEntities
                                                                 Where emailEntity.UserID = userId And emailEntity.EmailAddress = emailAddressToRemove
                                                                 Select emailEntity).SingleOrDefault
                ' An address that is not found is ignored without error.
                If userEmailEntity IsNot Nothing Then
                    context.UserEmailAddressEntities.Remove(userEmailEntity)
                    context.SaveChanges()
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Removes from the database the specified user role.
        ''' </summary>
        ''' <param name="userId">The user's internal identifier.</param>
        ''' <param name="roleId">The role's internal identifier.</param>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ManipulatesData)>
        Public Sub RemoveUserRole(ByVal userId As Integer, ByVal roleId As Long)
            Using context As New DocuProDataContext(_connectionString)
                Dim userRoleEntity As UserRoleEntity = (From userRole In context.UserRoleEntities
                                                        Where userRole.UserId = userId And userRole.RoleId = roleId
                                                        Select userRole).SingleOrDefault
                ' A missing pair is ignored without error.
                If userRoleEntity IsNot Nothing Then
                    context.UserRoleEntities.Remove(userRoleEntity)
                    context.SaveChanges()
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Updates the specified email address using the current time as the last time used.
        ''' </summary>
        ''' <param name="userID">The user internal identifier.</param>
        ''' <param name="emailAddress">The email address to update.</param>
        ''' <remarks>Since Entity Framework considers the email address value to be the key, Entity Framework cannot update the value of an existing email address.  Therefore, in the event the
        ''' email address must be updated, we will remove the existing email address and add a new email address.</remarks>
        Public Sub UpdateUserEmailAddressLastUsed(ByVal userID As Integer, ByVal emailAddress As String)
            Using context As New DocuProDataContext(_connectionString)
                ' Matching ignores surrounding spaces on both sides. SingleOrDefault throws if
                ' more than one stored address for the user matches after trimming.
                Dim userEmailAddress As UserEmailAddressEntity = (From userEmail In context.UserEmailAddressEntities
                                                                  Where userEmail.UserID = userID And userEmail.EmailAddress.Trim = emailAddress.Trim
                                                                  Select userEmail).SingleOrDefault
                If userEmailAddress IsNot Nothing Then
                    ' Only a leading space forces the rewrite, because the address is part of the
                    ' entity key and cannot be edited in place. Addresses with only trailing
                    ' spaces still match through Trim and just get a new timestamp.
                    If userEmailAddress.EmailAddress.StartsWith(" ") Then
                        ' The removal is saved before the add, which opens its own context and
                        ' saves separately. If the add fails, the old row stays removed.
                        context.UserEmailAddressEntities.Remove(userEmailAddress)
                        context.SaveChanges()
                        Me.AddUserEmailAddress(userID, emailAddress)
                    Else
                        userEmailAddress.LastUsedDateTime = Now
                        context.SaveChanges()
                    End If
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Gets the selected user's email signature.
        ''' </summary>
        ''' <param name="userID">The id of the user for the email signature lookup.</param>
        ''' <returns>The selected user's email signature.</returns>
        Public Function GetEmailSignature(ByVal userId As Integer) As String
            Using context As New DocuProDataContext(_connectionString)
                Dim user = (From users In context.UserEntities
                            Where users.UserId = userId).SingleOrDefault
                If user IsNot Nothing Then
                    ' Blank or whitespace-only signatures come back as an empty string, never
                    ' Nothing.
                    Return If(String.IsNullOrWhiteSpace(user.EmailSignature), String.Empty, user.EmailSignature)
                End If

                ' An unknown user also gives an empty string.
                Return String.Empty
            End Using
        End Function

        ''' <summary>
        ''' Saves the selected user's email signature.
        ''' </summary>
        ''' <param name="userId">The id of the Docupro user.</param>
        ''' <param name="signature">The user's signature text.</param>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WrapperToDatabase)>
        Public Sub SaveEmailSignature(ByVal userId As Integer, ByVal signature As String)
            Using context As New DocuProDataContext(_connectionString)
                Dim user As UserEntity = (From users In context.UserEntities
                                          Where users.UserId = userId).SingleOrDefault
                ' An unknown user is ignored without error, and the signature is stored as given,
                ' without trimming.
                If user IsNot Nothing Then
                    user.EmailSignature = signature
                    context.SaveChanges()
                End If
            End Using
        End Sub
    End Class
End Namespace
