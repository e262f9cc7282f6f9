Imports DocuProCommon.Entities
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports SoldaZa.DAL

''' <summary>
''' Wraps ErrorLogDal. The DAL is created on first use, not when the processor is constructed.
''' </summary>
Public Class ErrorLogProcessor
#Region " Fields "

    ' Data Access Layer Objects
    Dim _errorLogDal As Lazy(Of ErrorLogDal)

    ' Private connection string to access the database
    Private ReadOnly _connectionString As String

#End Region

#Region " Constructors "

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotNeeded)>
    Public Sub New()
        _InitializeDals()
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotNeeded)>
    Public Sub New(ByVal connectionString As String)
        _connectionString = connectionString
        _InitializeDals()
    End Sub

#End Region

#Region " Methods "

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotNeeded)>
    Private Sub _InitializeDals()

        ' Lazy defers building the DAL until the first AddErrorLog or LogEmail call. Constructing
        ' the processor never touches the database.
        _errorLogDal = New Lazy(Of ErrorLogDal)(Function() _LoadErrorLogDal())
    End Sub

#End Region

#Region " Data Access Layer "

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotNeeded)>
    Private Function _LoadErrorLogDal() As ErrorLogDal
        ' A null, empty or whitespace connection string uses the DAL's parameterless constructor.
        ' So New() and New("") behave the same.
        Return If(String.IsNullOrWhiteSpace(_connectionString),
                  New ErrorLogDal(),
                  New ErrorLogDal(_connectionString))
    End Function

#End Region

#Region " Adds "

    ''' <summary>
    ''' Adds an error to the error log table
    ''' </summary>
    ''' <param name="newError">Error to be added (the ErrorLogId property will be filled with the new id once created)</param>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ValidatedDalMethods)>
    Public Sub AddErrorLog(ByRef newError As ErrorLogEntity)
        ' Passed ByRef, so anything the DAL assigns to the reference reaches the caller's
        ' variable.
        _errorLogDal.Value.AddErrorLog(newError)
    End Sub

#End Region

#Region " Updates "

    '' Log Emailed
    ''' <summary>
    ''' Logs a object in the database.
    ''' </summary>
    ''' <param name="errorLogId">The id of the error to update</param>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PassThroughMethods)>
    Public Sub LogEmail(ByVal errorLogId As integer)
        _errorLogDal.Value.LogEmail(errorLogId)
    End Sub

#End Region

End Class
