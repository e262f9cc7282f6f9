' Tracks whether a request package is checked out by reading its checkout row and owner through
' the repository context, and writes check-ins and check-outs through Sql.CheckoutSqlProvider.
' Each lookup goes through getCheckOutState and stores its result in the shared _state field.
' Checkouts that have expired, or that belong to the current user on this machine and application
' instance, are removed through Repository.Checkouts and then treated as free. CheckOut throws
' while another holder's checkout is live. RemoveCheckOutForPackage reads _state, so a lookup must
' run before it.
Imports ERecordingModule.Domain
Imports ERecordingModule.Repository

Namespace DataAccess.Entity
    Friend Class CheckoutProvider
        Inherits ACheckoutProvider

        Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Shared between calls: set by isPackageCheckedOut and GetCheckOutInformation, then read
        ''' by CheckOut's error message and by RemoveCheckOutForPackage.
        ''' </summary>
        Private _state As ICheckoutState(Of IRequestPackage) = Nothing


        Public Overrides Sub CheckIn(ByVal requestPackage As IRequestPackage)
            Dim sqlProvider As New Sql.CheckoutSqlProvider

            sqlProvider.CheckPackageIn(requestPackage)
        End Sub

        Public Overrides Sub CheckOut(ByVal requestPackage As IRequestPackage)
            ' isPackageCheckedOut has just refreshed _state, so the message names the holder of
            ' the live checkout it found.
            If (isPackageCheckedOut(requestPackage)) Then
                Throw New InvalidOperationException(String.Format("Package is already checked out to: {0} on workstation: {1}", _state.User.FullName, _state.Workstation))
            End If

            Dim checkouts As New Sql.CheckoutSqlProvider
            checkouts.CheckPackageOut(requestPackage)
        End Sub
        Public Overrides Function CanAccess(ByVal request As IRequestPackage) As Boolean
            ' Access is refused only when another user, workstation or application instance holds
            ' an unexpired checkout; a checkout held by the current session is removed as a side
            ' effect and access is granted.
            If isPackageCheckedOut(request) Then
                Return False
            End If


            Return True
        End Function
        Public Overrides Function GetCheckOutInformation(Of CheckoutItemType)(ByVal package As IRequestPackage) As ICheckoutState(Of CheckoutItemType)
            ' When no checkout row exists this is Nothing, and the cast below passes Nothing
            ' through.
            _state = getCheckOutState(package)

            If (_state IsNot Nothing AndAlso isCheckoutExpired(_state)) Then
                Repository.Checkouts.RemoveCheckOutForPackage(package)
                Return Nothing
            End If

            Return DirectCast(_state, ICheckoutState(Of CheckoutItemType))
        End Function
        Friend Overrides Sub RemoveCheckOutForPackage(ByVal request As IRequestPackage)
            Dim checkouts As New Sql.CheckoutSqlProvider
            Dim userId As Integer = 0

            ' Deletes only when the previously loaded holder is the current user; for any other
            ' holder nothing happens, and the request is used only for its package id.
            If _state.User IsNot Nothing AndAlso _state.User.UserID = Manager.DocuProUser.UserID Then
                checkouts.DeleteCheckoutedOutPackageForUser(request.ePackageId, CInt(_state.User.UserID))
            End If

        End Sub


        Private Function isPackageCheckedOut(ByVal request As IRequestPackage) As Boolean
            _state = getCheckOutState(request)

            If (_state Is Nothing) Then
                Return False
            End If

            If (isCheckoutExpired(_state)) Then
                Repository.Checkouts.RemoveCheckOutForPackage(request)
                Return False
            End If


            ' Expiry is tested first. For example, a checkout by the current user on this machine
            ' but from another application instance still returns True and blocks.
            If (isCheckedOutToCurrentUser(_state) AndAlso isCheckedOutToCurrentWorkstation(_state) AndAlso isCheckoutToCurrentInstance(_state)) Then
                Repository.Checkouts.RemoveCheckOutForPackage(request)
                Return False
            End If

            Return True
        End Function

        Private Function getCheckOutState(ByVal request As IRequestPackage) As ICheckoutState(Of IRequestPackage)
            Dim checkouts As Checkout
            Using context = Repository.GetContext()
                ' Takes the first row matching the package id with item type 7; the context is
                ' disposed before getUserFromData opens its own.
                checkouts = (From states In context.Checkouts Where states.ItemID = request.ePackageId And states.ItemType = 7 Select states).FirstOrDefault
            End Using
            Dim state As ICheckoutState(Of IRequestPackage) = Nothing

            If (checkouts IsNot Nothing) Then
                state = New PackageCheckoutState(request)
                state.Expiration = checkouts.Expiration
                state.Id = checkouts.CheckoutID
                state.IsCheckedOut = checkouts.CheckedOut
                ' getUserFromData returns Nothing when no user row matches, and
                ' isCheckedOutToCurrentUser then treats the checkout as someone else's.
                state.User = getUserFromData(CInt(checkouts.UserId))
                state.Workstation = checkouts.Workstation
                state.ApplicationId = checkouts.ApplicationId
            End If


            Return state
        End Function

        Private Function isCheckoutExpired(ByVal state As ICheckoutState(Of IRequestPackage)) As Boolean
            ' Compared with local time, so an expiration equal to the current instant does not
            ' count as expired.
            If (state.Expiration < DateTime.Now) Then
                Return True
            End If

            Return False
        End Function

        Private Function isCheckedOutToCurrentUser(ByVal state As ICheckoutState(Of IRequestPackage)) As Boolean
            If (state.User IsNot Nothing AndAlso state.User.UserID = Manager.DocuProUser.UserID) Then
                Return True
            End If

            Return False
        End Function

        Private Function isCheckedOutToCurrentWorkstation(ByVal state As ICheckoutState(Of IRequestPackage)) As Boolean
            If (state.Workstation = Environment.MachineName) Then
                Return True
            End If

            Return False
        End Function

        Private Function isCheckoutToCurrentInstance(ByVal state As ICheckoutState(Of IRequestPackage)) As Boolean
            If state.ApplicationId = Repository.ApplicationId Then
                Return True
            End If

            Return False
        End Function

        Private Function getUserFromData(ByVal userId As Integer) As IUser
            Dim tmpUser As User
            Using context = Repository.GetContext()
                tmpUser = (From user In context.Users Where user.UserID = userId Select user).FirstOrDefault
            End Using

            If (tmpUser IsNot Nothing) Then
                ' The fourth and fifth constructor arguments are always an empty string and zero;
                ' only name, id, full name and cash drawer come from the row.
                Return New DocuProUser(tmpUser.UserName, tmpUser.UserID, tmpUser.FullName, String.Empty, 0, CInt(tmpUser.CashDrawerID))
            End If

            Return Nothing
        End Function


    End Class
End Namespace
