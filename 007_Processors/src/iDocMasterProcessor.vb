' Reads county-level settings from the master data layer, namely the customer Id, the image path
' and the database location behind a county connection string. The layer is created lazily on
' first use, from the constructor's connection string or, when that is blank, through its
' parameterless constructor. GetCountyConnectionString joins the server and database name from the
' layer with the SQL login held in the class constants.
Imports System.ServiceModel
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes
Imports SoldaZa.DAL
Imports DocuProCommon.Events
Imports DocuProCommon.POCO.IDocMaster
Imports System.Data.SqlClient

''' <summary>
''' A processor for the iDocMaster processes
''' </summary>
Public Class iDocMasterProcessor
    Private iDocMasterDal As Lazy(Of iDocMasterDal)
    Private ReadOnly _connectionString As String
    Private Const county_db_user_id As String = "DocuProServer"
    Private Const county_db_password As String = "<password>"

    ''' <summary>
    ''' Loads dependencies using config driven connection strings.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Initilization)>
    Public Sub New()
        _InitializeDals()
    End Sub

    ''' <summary>
    ''' Loads dependencies using the specified connection strings.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Initilization)>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
        _InitializeDals()
    End Sub

#Region "Helpers"

#Region "Initiatlization"

    ''' <summary>
    ''' Loads the data access dependencies
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Initilization)>
    Private Sub _InitializeDals()
        iDocMasterDal = New Lazy(Of iDocMasterDal)(Function() _LoadiDocMasterDal())
    End Sub

    ''' <summary>
    ''' Loads the iDocMaster Data Access Layer
    ''' </summary>
    ''' <returns></returns>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Initilization)>
    Private Function _LoadiDocMasterDal() As iDocMasterDal
        ' The If operator evaluates only the chosen branch, so just one data layer is constructed.
        Return If(String.IsNullOrWhiteSpace(_connectionString), New iDocMasterDal(), New iDocMasterDal(_connectionString))
    End Function

#End Region

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Function GetCustomerId(countyKey As String) As Integer
        Return iDocMasterDal.Value.GetCustomerId(countyKey)
    End Function

    ''' <summary>
    ''' Returns an empty string when the master layer has no connection info for the key, so callers
    ''' need to check for empty before connecting.
    ''' </summary>
    Public Function GetCountyConnectionString(countyKey As String) As String
        Dim countyConnectionString As String = String.Empty
        Dim countyConnectionInfo As iDocCountyConnectionInfo = iDocMasterDal.Value.GetCountyConnectionInfo(countyKey)
        If countyConnectionInfo IsNot Nothing Then
            ' IntegratedSecurity False forces SQL authentication. The server and catalog come from
            ' the lookup while the user and password come from the constants, so every county
            ' connects with the same login.
            Dim sqlConnectionStringBuilder = New SqlConnectionStringBuilder() With {
                .DataSource = countyConnectionInfo.DatabaseServer,
                .IntegratedSecurity = False,
                .InitialCatalog = countyConnectionInfo.DatabaseName,
                .UserID = county_db_user_id,
                .Password = county_db_password
            }
            ' The builder quotes values as needed, so a server or database name containing a
            ' separator such as ';' is escaped and does not break the string.
            countyConnectionString = sqlConnectionStringBuilder.ConnectionString
        End If
        Return countyConnectionString
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Function GetCountyImagePath(countyKey As String) As String
        Return iDocMasterDal.Value.GetCountyImagePath(countyKey)
    End Function


#End Region

End Class
