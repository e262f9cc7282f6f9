Imports SoldaZa.Data
Imports Microsoft.Practices.Prism
Imports Microsoft.Practices.Prism.Events
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Core.EventAggregation
Imports DocuProCommon.POCO

Namespace DAL
''' <summary>
''' This class only holds the connection string. The parameterless constructor reads the primary
''' setting, and the other lets a caller point at another database.
''' </summary>
Public Class ExportDal

    Private ReadOnly _connectionString As String

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Property)>
    Public Sub New()
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Property)>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
    End Sub
End Class
End Namespace
