' Wraps a single ApexProductsDal and passes customer-key lookups and county-level server and
' workstation queries straight through to it. The DAL is created lazily on first use, so
' constructing the processor touches nothing. The two update methods are upserts: each first asks
' the DAL whether a matching record exists, then calls the DAL's update or add method, as two
' separate calls.
Imports DocuProCommon
Imports DocuProCommon.Core

Public Class ApexProductsProcessor
    ''' <summary>
    ''' Holds the DAL behind Lazy so that _LoadApexProductsDal builds it once, on the first Value
    ''' access.
    ''' </summary>
    Private _apexProductsDal As Lazy(Of SoldaZa.DAL.ApexProductsDal)

#Region "Constructors"

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SimplePropertySets)>
    Public Sub New()
        _InitializeDals()
    End Sub


#End Region

#Region "Private Methods"

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SimplePropertySets)>
    Private Sub _InitializeDals()
        _apexProductsDal = New Lazy(Of SoldaZa.DAL.ApexProductsDal)(Function() _LoadApexProductsDal())
    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SimplePropertySets)>
    Private Function _LoadApexProductsDal() As SoldaZa.DAL.ApexProductsDal
        Return New SoldaZa.DAL.ApexProductsDal()
    End Function

#End Region

#Region "Public Methods"

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Function GetAssignedDocumentProVersion(customerKey As String) As String
        Return _apexProductsDal.Value.GetAssignedDocumentProVersion(customerKey)
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Function GetCustomerIdFromCustomerKey(customerKey As String) As Long
        Return _apexProductsDal.Value.GetCustomerIdFromCustomerKey(customerKey)
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Function GetServerInfo(countyId As Integer) As List(Of DocuProCommon.Entities.ApexProducts.CountyServerInfoEntity)
        Return _apexProductsDal.Value.GetServerInfo(countyId)
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.SingleLineMethods)>
    Public Function GetWorkstationDetails(countyId As Integer) As List(Of DocuProCommon.Entities.ApexProducts.CountyWorkstationDetailEntity)
        Return _apexProductsDal.Value.GetWorkstationDetails(countyId)
    End Function

    Public Sub UpdateServerInformation(args As DocuProCommon.Arguments.DPServerInfoArgs)
        ' A record is identified by the pair CountyID and ServerName. Other fields in args change
        ' which values are written, not whether an update or an insert happens.
        Dim doesServerInfoExist = _apexProductsDal.Value.DoesServerInformationRecordExist(args.CountyID, args.ServerName)

        If doesServerInfoExist Then
            _apexProductsDal.Value.UpdateDocuProServerInfo(args)
        Else
            _apexProductsDal.Value.AddDocuProServerInfo(args)
        End If

    End Sub

    Public Sub UpdateWorkstationDetails(args As DocuProCommon.Arguments.UpdateWorkstationDetailsArgs)
        ' Matching uses CustomerId, WindowsUser and WorkstationName together, so the same user on
        ' a second workstation gets a new record rather than an update.
        Dim doRecordExist = _apexProductsDal.Value.DoesWorkstationDetailRecordExist(args.CustomerId, args.WindowsUser, args.WorkstationName)

        If doRecordExist Then
            _apexProductsDal.Value.UpdateWorkstationDetails(args)
        Else
            _apexProductsDal.Value.AddWorkstationDetails(args)
        End If


    End Sub

#End Region
End Class
