' Passes item checkout operations straight to a CheckoutDal: checking out, checking in, testing
' whether an item is checked out, listing checkouts and deleting a checkout by ID. The DAL is
' built lazily on first use. It is built from the connection string given to the constructor, or
' with its parameterless constructor when none, or only whitespace, was given.
Imports SoldaZa
Imports SoldaZa.DAL
Imports DocuProCommon
Imports DocuProCommon.Core
Imports DocuProCommon.POCO

Public Class CheckoutProcessor
    ''' <summary>
    ''' _LoadCheckoutDal creates this once, on the first Value access by any public method.
    ''' </summary>
    Private _checkoutDal As Lazy(Of CheckoutDal)
    Private ReadOnly _connectionString As String

#Region "Constructors"

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SimplePropertySets)>
    Public Sub New()
        _InitializeDals()
    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SimplePropertySets)>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
        _InitializeDals()
    End Sub

#End Region

#Region "Private Methods"

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SimplePropertySets)>
    Private Sub _InitializeDals()
        _checkoutDal = New Lazy(Of CheckoutDal)(Function() _LoadCheckoutDal())
    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SimplePropertySets)>
    Private Function _LoadCheckoutDal() As CheckoutDal
        Dim dal As CheckoutDal
        ' A connection string that is Nothing, empty or whitespace selects CheckoutDal's
        ' parameterless constructor.
        If String.IsNullOrWhiteSpace(_connectionString) Then
            dal = New CheckoutDal
        Else
            dal = New CheckoutDal(_connectionString)
        End If

        Return dal
    End Function

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' An item is identified by itemId together with itemType. The user, workstation and
    ''' application ID are passed along as well, and the DAL decides how they affect the returned
    ''' CheckoutResponse.
    ''' </summary>
    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Function IsCheckedOut(itemId As Integer, itemType As Integer, userId As Integer, workstation As String, applicationId As String) As CheckoutResponse
        Return _checkoutDal.Value.IsCheckedOut(itemId, itemType, userId, workstation, applicationId)
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Sub CheckIn(itemId As Integer, itemType As Integer, userId As Integer, workstation As String, applicationId As String)
        _checkoutDal.Value.CheckIn(itemId, itemType, userId, workstation, applicationId)
    End Sub

    ''' <summary>
    ''' This overload passes only the item ID and type, with no user, workstation or application ID.
    ''' </summary>
    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Sub CheckIn(itemId As Integer, itemType As Integer)
        _checkoutDal.Value.CheckIn(itemId, itemType)
    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Function GetCheckouts() As List(Of CheckOutItem)
        Return _checkoutDal.Value.GetCheckouts()
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Sub CheckOut(itemId As Integer, itemType As Integer, userId As Integer, workstation As String, applicationId As String)
        _checkoutDal.Value.CheckOut(itemId, itemType, userId, workstation, applicationId)
    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Sub DeleteCheckout(checkoutId As Integer)
        _checkoutDal.Value.DeleteCheckout(checkoutId)
    End Sub

#End Region
End Class
