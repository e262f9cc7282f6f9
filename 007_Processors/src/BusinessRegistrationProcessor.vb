' Looks up the business registration linked to a document by handing the call to a data access
' object that is only created when it is first needed. Each constructor stores the optional
' connection string and then calls _InitializeDals, which wraps _LoadBusinessRegistrationDal in a
' Lazy. The first read of the Lazy's Value builds the DAL, and later calls reuse that same
' instance. Whether a connection string was supplied decides which DAL constructor is used.
Imports SoldaZa
Imports SoldaZa.DAL

Public Class BusinessRegistrationProcessor

#Region " Private Variables "
    ''' <summary>
    ''' Set by _InitializeDals in both constructors, so it is never Nothing after construction. The
    ''' factory runs once, on the first access to Value.
    ''' </summary>
    Private _businessRegistrationDal As Lazy(Of BusinessRegistrationDal)
    ''' <summary>
    ''' Stays Nothing when the parameterless constructor is used, which makes the DAL fall back to
    ''' its own default constructor.
    ''' </summary>
    Private ReadOnly _connectionString As String
#End Region

#Region " Constructors "
    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverageAttribute(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.InitMemberLogic)>
    Public Sub New()
        _InitializeDals()
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverageAttribute(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.InitMemberLogic)>
    Public Sub New(ByVal connectionString As String)
        ' The Lazy factory reads this field only when the DAL is first requested, so the value
        ' stored here is the one the DAL gets.
        _connectionString = connectionString
        _InitializeDals()
    End Sub
#End Region

#Region " Public Methods "
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' GetBusinessRegistrationIdByDocumentId
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''' <summary>
    ''' Wrapper for GetBusinessRegistrationIdByDocumentId which calls the DataAccess method
    ''' </summary>
    ''' <returns>An integer representing the Business Registration Id for the specified
    ''' DocumentId if the document is linked to a Business Registration.</returns>
    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.SimpleMethodCall)>
    Public Function GetBusinessRegistrationIdByDocumentId(ByVal documentId As Integer) As Integer
        ' The first call here triggers DAL construction. The result comes straight from the DAL,
        ' so an unlinked document gets whatever the DAL returns.
        Return _businessRegistrationDal.Value.GetBusinessRegistrationIdByDocumentId(documentId)
    End Function

#End Region

#Region " Private Methods "

#Region " Class Initialization Methods "
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' _InitializeDals
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''' <summary>
    ''' Initializes all lazy DAL classes
    ''' </summary>
    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.InitMemberLogic)>
    Private Sub _InitializeDals()
        ' Load Main Dal
        _businessRegistrationDal = New Lazy(Of DAL.BusinessRegistrationDal)(Function()
                                                                               Return _LoadBusinessRegistrationDal()
                                                                           End Function)
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' _LoadBusinessRegistrationDal
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''' <summary>
    ''' Initializes a new BusinessRegistrationDal class and returns it
    ''' </summary>
    ''' <returns>A BusinessRegistrationDal</returns>
    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.InitMemberLogic)>
    Private Function _LoadBusinessRegistrationDal() As DAL.BusinessRegistrationDal
        ' Nothing, empty and whitespace-only strings all count as absent. For example, "  "
        ' selects the parameterless DAL constructor rather than being passed on.
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New DAL.BusinessRegistrationDal()
        Else
            Return New DAL.BusinessRegistrationDal(_connectionString)
        End If
    End Function

#End Region

#End Region

End Class
