Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports SoldaZa.Data

Namespace DAL
''' <summary>
''' Locks on items (documents, packages ...) in the Checkouts table. A checkout holds while it is
''' not expired and not checked in; the caller's own checkout (same user, workstation and
''' application instance) never locks the caller out. Each method opens and disposes its own
''' context.
''' </summary>
Public Class CheckoutDal

#Region " Class Level Variables "

    ' How long a checkout holds when it is not checked in.
    Private Const CHECKOUT_EXPIRATION_HOURS As Integer = 24

    Private ReadOnly _connectionString As String

#End Region

#Region " Constructors "

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PassThroughCode)>
    Public Sub New()
        ' Falls back to the connection string in the application settings.
        Me._connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PassThroughCode)>
    Public Sub New(connectionString As String)
        Me._connectionString = connectionString
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Whether another user, workstation or application instance holds the item, and who holds
    ''' it. A checkout whose user has no user row is ignored.
    ''' </summary>
    Public Function IsCheckedOut(itemId As Integer, itemType As Integer, userId As Integer, workstation As String, applicationId As String) As CheckoutResponse

        Dim currentTime As Date = Now

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            Dim holder = (From ce In objDocuProDataContext.CheckoutEntities
                          Join ue In objDocuProDataContext.UserEntities On ce.UserId Equals ue.UserId
                          Where ce.ItemID = itemId And ce.ItemType = itemType And ce.Expiration >= currentTime And ce.CheckedOut = True
                          Where Not (ce.UserId = userId AndAlso ce.Workstation = workstation AndAlso ce.ApplicationId = applicationId)
                          Select ue.FullName, HolderWorkstation = ce.Workstation).FirstOrDefault()

            If holder Is Nothing Then
                Return New CheckoutResponse With {.IsCheckedOut = False}
            End If

            Return New CheckoutResponse With {.IsCheckedOut = True, .UserName = holder.FullName, .Workstation = holder.HolderWorkstation}

        End Using

    End Function

    ''' <summary>
    ''' Checks in the caller's own checkouts of the item.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseUpdater)>
    Public Sub CheckIn(itemId As Integer, itemType As Integer, userId As Integer, workstation As String, applicationId As String)

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            Dim checkouts = (From ce In objDocuProDataContext.CheckoutEntities
                             Where ce.ItemID = itemId And ce.ItemType = itemType And ce.CheckedOut = True And
                                   ce.UserId = userId And ce.Workstation = workstation And ce.ApplicationId = applicationId).ToList()

            For Each checkout As CheckoutEntity In checkouts
                checkout.CheckedOut = False
            Next
            objDocuProDataContext.SaveChanges()

        End Using

    End Sub

    ''' <summary>
    ''' Checks in every checkout of the item, whoever holds it.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseUpdater)>
    Public Sub CheckIn(itemId As Integer, itemType As Integer)

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            Dim checkouts = (From ce In objDocuProDataContext.CheckoutEntities
                             Where ce.ItemID = itemId And ce.ItemType = itemType And ce.CheckedOut = True).ToList()

            For Each checkout As CheckoutEntity In checkouts
                checkout.CheckedOut = False
            Next
            objDocuProDataContext.SaveChanges()

        End Using

    End Sub

    ''' <summary>
    ''' Writes a fresh checkout of the item for the caller, in place of the caller's earlier ones.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccessor)>
    Public Sub CheckOut(itemId As Integer, itemType As Integer, userId As Integer, workstation As String, applicationId As String)

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            Dim ownCheckouts = (From ce In objDocuProDataContext.CheckoutEntities
                                Where ce.ItemID = itemId And ce.ItemType = itemType And
                                      ce.UserId = userId And ce.Workstation = workstation And ce.ApplicationId = applicationId).ToList()
            objDocuProDataContext.CheckoutEntities.RemoveRange(ownCheckouts)

            objDocuProDataContext.CheckoutEntities.Add(New CheckoutEntity With {
                .ItemID = itemId,
                .ItemType = itemType,
                .UserId = userId,
                .Workstation = workstation,
                .ApplicationId = applicationId,
                .Expiration = Now.AddHours(CHECKOUT_EXPIRATION_HOURS),
                .CheckedOut = True})
            objDocuProDataContext.SaveChanges()

        End Using

    End Sub

    ''' <summary>
    ''' Every checkout not checked in, expired ones included, with its holder's name, ordered by
    ''' expiration.
    ''' </summary>
    Public Function GetCheckouts() As List(Of CheckOutItem)

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            Return (From ce In objDocuProDataContext.CheckoutEntities
                    Group Join ue In objDocuProDataContext.UserEntities On ce.UserId Equals ue.UserId Into users = Group
                    From ue In users.DefaultIfEmpty()
                    Where ce.CheckedOut = True
                    Order By ce.Expiration
                    Select New CheckOutItem With {
                        .CheckoutId = ce.CheckoutID,
                        .ItemId = ce.ItemID,
                        .ItemType = ce.ItemType,
                        .UserId = ce.UserId,
                        .UserName = If(ue Is Nothing, Nothing, ue.FullName),
                        .Workstation = ce.Workstation,
                        .Expiration = ce.Expiration}).ToList()

        End Using

    End Function

    ''' <summary>
    ''' An unknown id is ignored.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseDeleter)>
    Public Sub DeleteCheckout(checkoutId As Integer)

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            Dim checkoutToDelete = (From ce In objDocuProDataContext.CheckoutEntities
                                    Where ce.CheckoutID = checkoutId).SingleOrDefault()

            If checkoutToDelete IsNot Nothing Then
                objDocuProDataContext.CheckoutEntities.Remove(checkoutToDelete)
                objDocuProDataContext.SaveChanges()
            End If

        End Using

    End Sub

#End Region

End Class
End Namespace
