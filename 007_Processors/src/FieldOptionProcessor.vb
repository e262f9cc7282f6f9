Imports System.ServiceModel
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes
Imports SoldaZa.DAL
Imports DocuProCommon.Events
Imports DocuProCommon.Entities

''' <summary>
''' A processor for the field option processes 
''' </summary>
Public Class FieldOptionProcessor
    ''' <summary>
    ''' Lazy, so the DAL is only created when a field option method first runs.
    ''' </summary>
    Private _fieldOptionDal As Lazy(Of FieldOptionDal)
    Private ReadOnly _connectionString As String


#Region "Constructors"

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

#End Region

#Region "Helpers"

#Region "Initiatlization"

    ''' <summary>
    ''' Loads the data access dependencies
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Initilization)>
    Private Sub _InitializeDals()
        _fieldOptionDal = New Lazy(Of FieldOptionDal)(Function() _LoadFieldOptionDal())
    End Sub

    ''' <summary>
    ''' Loads the field option Data Access Layer
    ''' </summary>
    ''' <returns></returns>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Initilization)>
    Private Function _LoadFieldOptionDal() As FieldOptionDal

        ' A null, empty or whitespace string uses the config-driven DAL. That covers the
        ' parameterless constructor, where _connectionString stays Nothing.
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New FieldOptionDal()
        Else
            Return New FieldOptionDal(_connectionString)
        End If

    End Function

#End Region

    ''' <summary>
    ''' Thin pass-throughs to the DAL, excluded from coverage because they only reach the database.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Function GetFieldOptions(formID As Integer) As List(Of DocuProCommon.POCO.FieldOption)
        Return _fieldOptionDal.Value.GetFieldOptions(formID)
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Sub SaveFieldOptions(options As List(Of DocuProCommon.POCO.FieldOption))
        _fieldOptionDal.Value.SaveFieldOptions(options)
    End Sub

#End Region
End Class
