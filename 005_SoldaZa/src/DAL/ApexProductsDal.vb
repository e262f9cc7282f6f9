Imports DocuProCommon.Arguments
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities.ApexProducts
Imports DocuProCommon.Enums
Imports SoldaZa.Data

Namespace DAL
''' <summary>
''' The central products database: the counties (customers), their assigned DocuPro version and
''' the server and workstation details each county reports. Each method opens and disposes its
''' own context.
''' </summary>
Public Class ApexProductsDal

#Region " Class Level Variables "

    ''' <summary>
    ''' A constructor sets this once, and every method uses it to open a fresh
    ''' ApexProductsDataContext, so no context or tracked entity outlives a call.
    ''' </summary>
    Private ReadOnly _connectionString As String

#End Region

#Region " Constructors "

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PassThroughCode)>
    Public Sub New()
        ' Falls back to the products database's connection string in the application settings.
        Me._connectionString = My.Settings.ApexProductsConnectionString
    End Sub

    ''' <summary>
    ''' The string is taken as given, and every later call on this instance uses that database in
    ''' place of the one named in the settings.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PassThroughCode)>
    Public Sub New(connectionString As String)
        Me._connectionString = connectionString
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' The DocuPro version assigned to the customer with this key; Nothing for an unknown key.
    ''' </summary>
    Public Function GetAssignedDocumentProVersion(customerKey As String) As String

        Using objApexProductsDataContext As ApexProductsDataContext = New ApexProductsDataContext(Me._connectionString)

            ' No Order By is applied, so if more than one customer row had this key, the database
            ' decides whose version comes back. With no matching row, FirstOrDefault gives
            ' Nothing.
            Return (From ace In objApexProductsDataContext.ApexCustomerEntities
                    Where ace.CustomerKey = customerKey
                    Select ace.DocuproVersion).FirstOrDefault()

        End Using

    End Function

    ''' <summary>
    ''' Returns 0 for an unknown key.
    ''' </summary>
    Public Function GetCustomerIdFromCustomerKey(customerKey As String) As Long

        Using objApexProductsDataContext As ApexProductsDataContext = New ApexProductsDataContext(Me._connectionString)

            ' CustomerId is read as a Long, while the county methods below take an Integer county
            ' id. A caller passing this value on must narrow it, and a value above
            ' Integer.MaxValue would not fit.
            Return (From ace In objApexProductsDataContext.ApexCustomerEntities
                    Where ace.CustomerKey = customerKey
                    Select ace.CustomerId).FirstOrDefault()

        End Using

    End Function

    Public Function GetServerInfo(countyId As Integer) As List(Of CountyServerInfoEntity)

        Using objApexProductsDataContext As ApexProductsDataContext = New ApexProductsDataContext(Me._connectionString)

            ' ToList runs the query before the Using block disposes the context; returning the
            ' query itself would leave it to run against a disposed context. An unknown county
            ' gives an empty list, not Nothing.
            Return (From csie In objApexProductsDataContext.CountyServerInfoEntities
                    Where csie.CountyId = countyId
                    Order By csie.ServerName
                    Select csie).ToList()

        End Using

    End Function

    Public Function GetWorkstationDetails(countyId As Integer) As List(Of CountyWorkstationDetailEntity)

        Using objApexProductsDataContext As ApexProductsDataContext = New ApexProductsDataContext(Me._connectionString)

            ' Sorting by workstation name and then by Windows user keeps each workstation's users
            ' together, for example PC1 userA, PC1 userB, PC2 userA.
            Return (From cwde In objApexProductsDataContext.CountyWorkstationDetailEntities
                    Where cwde.CountyId = countyId
                    Order By cwde.WorkstationName, cwde.WindowsUser
                    Select cwde).ToList()

        End Using

    End Function

    ''' <summary>
    ''' This matches on the same county id and server name as UpdateDocuProServerInfo, so True means
    ''' an update will find a row and False means only AddDocuProServerInfo will write one.
    ''' </summary>
    Public Function DoesServerInformationRecordExist(countyId As Integer, serverName As String) As Boolean

        Using objApexProductsDataContext As ApexProductsDataContext = New ApexProductsDataContext(Me._connectionString)

            Return (From csie In objApexProductsDataContext.CountyServerInfoEntities
                    Where csie.CountyId = countyId And csie.ServerName = serverName).Any()

        End Using

    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccessor)>
    Public Sub AddDocuProServerInfo(args As DPServerInfoArgs)

        Using objApexProductsDataContext As ApexProductsDataContext = New ApexProductsDataContext(Me._connectionString)

            ' This inserts without looking for an existing row with this county and server name. A
            ' second call for the same pair adds a second row, and UpdateDocuProServerInfo then
            ' changes only whichever one it finds first.
            Dim serverInfo = New CountyServerInfoEntity

            With serverInfo
                .CountyId = args.CountyID
                .ServerName = args.ServerName
                .ServerIP = args.ServerIP
                ' The run time is the local clock of the machine running this code at the moment
                ' of the insert, not a value supplied in args.
                .LastRunDateTime = Now
                .DPServerVersion = args.DocuProServerVersion
                .OS = args.OperatingSystem
                .SQLServerName = args.SQLServerName
                .SQLServerVersion = args.SQLServerVersion
                .CPU = args.CPU
                .Memory = args.Memory
                .FreeDiskSpace = args.FreeDiskSpace
            End With

            ' Add only stages the row; nothing reaches the database until SaveChanges runs, before
            ' the context is disposed.
            objApexProductsDataContext.CountyServerInfoEntities.Add(serverInfo)
            objApexProductsDataContext.SaveChanges()

        End Using

    End Sub

    ''' <summary>
    ''' Updates the county's row for the server; with no such row nothing is saved.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseUpdater)>
    Public Sub UpdateDocuProServerInfo(args As DPServerInfoArgs)

        Using objApexProductsDataContext As ApexProductsDataContext = New ApexProductsDataContext(Me._connectionString)

            ' The county id and server name are the lookup key. If several rows share them, only
            ' the first one returned is updated.
            Dim existingServerInfo = (From csie In objApexProductsDataContext.CountyServerInfoEntities
                                      Where csie.CountyId = args.CountyID And csie.ServerName = args.ServerName).FirstOrDefault()

            If existingServerInfo IsNot Nothing Then

                ' CountyId and ServerName are not assigned because they are what found the row;
                ' every other reported field is overwritten from args.
                existingServerInfo.ServerIP = args.ServerIP
                existingServerInfo.LastRunDateTime = Now
                existingServerInfo.DPServerVersion = args.DocuProServerVersion
                existingServerInfo.OS = args.OperatingSystem
                existingServerInfo.SQLServerName = args.SQLServerName
                existingServerInfo.SQLServerVersion = args.SQLServerVersion
                existingServerInfo.CPU = args.CPU
                existingServerInfo.Memory = args.Memory
                existingServerInfo.FreeDiskSpace = args.FreeDiskSpace

                objApexProductsDataContext.SaveChanges()

            End If

        End Using

    End Sub

    ''' <summary>
    ''' The parameter is named customerId but is compared with CountyId. The three-part match is the
    ''' same one UpdateWorkstationDetails uses.
    ''' </summary>
    Public Function DoesWorkstationDetailRecordExist(customerId As Integer, windowsUser As String, workstationName As String) As Boolean

        Using objApexProductsDataContext As ApexProductsDataContext = New ApexProductsDataContext(Me._connectionString)

            Return (From cwde In objApexProductsDataContext.CountyWorkstationDetailEntities
                    Where cwde.CountyId = customerId And cwde.WindowsUser = windowsUser And cwde.WorkstationName = workstationName).Any()

        End Using

    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseAccessor)>
    Public Sub AddWorkstationDetails(args As UpdateWorkstationDetailsArgs)

        Using objApexProductsDataContext As ApexProductsDataContext = New ApexProductsDataContext(Me._connectionString)

            Dim workstationDetail = New CountyWorkstationDetailEntity

            With workstationDetail
                ' The county column is filled from args.CustomerId, the same value that the
                ' existence check and the update match on.
                .CountyId = args.CustomerId
                .CPU = args.CPU
                .LastRunDateTime = Now
                .DPVersion = args.DocuProVersion
                ' LastRunDateTime and FirstRunDateTime both start now. Later updates change only
                ' LastRunDateTime.
                .FirstRunDateTime = Now
                .IsInternetConnected = args.IsInternetConnected
                .Memory = args.Memory
                .OS = args.OperatingSystem
                .WindowsUser = args.WindowsUser
                .WorkstationName = args.WorkstationName
                .Domain = args.Domain
                .ScreenResolution = args.ScreenResolution
                .ComputerDescription = args.ComputerDescription
                .CPUArchitechture = args.CPUArchitechture
                .MaxDotNet = args.MaxDotNetVersion
                .ShellVersion = args.ShellVersion
            End With

            ' Like AddDocuProServerInfo, this always inserts. A second call for the same county,
            ' user and workstation adds a second row.
            objApexProductsDataContext.CountyWorkstationDetailEntities.Add(workstationDetail)
            objApexProductsDataContext.SaveChanges()

        End Using

    End Sub

    ''' <summary>
    ''' Updates the county's row for the user on the workstation; with no such row nothing is
    ''' saved.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseUpdater)>
    Public Sub UpdateWorkstationDetails(args As UpdateWorkstationDetailsArgs)

        Using objApexProductsDataContext As ApexProductsDataContext = New ApexProductsDataContext(Me._connectionString)

            ' FirstOrDefault picks one row for the county, Windows user and workstation, so when
            ' duplicates exist only that row is changed.
            Dim workstationDetails = (From cwde In objApexProductsDataContext.CountyWorkstationDetailEntities
                                      Where cwde.CountyId = args.CustomerId And cwde.WindowsUser = args.WindowsUser And
                                            cwde.WorkstationName = args.WorkstationName).FirstOrDefault()

            If workstationDetails IsNot Nothing Then

                ' CountyId, WindowsUser and WorkstationName are left as they are because they form
                ' the lookup key.
                workstationDetails.CPU = args.CPU
                workstationDetails.DPVersion = args.DocuProVersion
                workstationDetails.IsInternetConnected = args.IsInternetConnected
                workstationDetails.MaxDotNet = args.MaxDotNetVersion
                workstationDetails.Memory = args.Memory
                workstationDetails.OS = args.OperatingSystem
                workstationDetails.ShellVersion = args.ShellVersion
                workstationDetails.CPUArchitechture = args.CPUArchitechture
                workstationDetails.Domain = args.Domain
                workstationDetails.ScreenResolution = args.ScreenResolution
                workstationDetails.ComputerDescription = args.ComputerDescription
                ' FirstRunDateTime is left alone so it keeps the time of the first insert.
                workstationDetails.LastRunDateTime = Now

                ' The row was loaded through this context, so SaveChanges writes the assigned
                ' values back to it without any Add.
                objApexProductsDataContext.SaveChanges()

            End If

        End Using

    End Sub

#End Region

End Class
End Namespace
