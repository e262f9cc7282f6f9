' Stores a connection string for data access, read from the PrimaryConnectionString setting by the
' parameterless constructor or supplied by the caller.
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums

Namespace DAL
Public Class TransactionDal

    Private ReadOnly _connectionString As String

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ByDesign)>
    Sub New()
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ByDesign)>
    Sub New(connectionString As String)
        _connectionString = connectionString
    End Sub

End Class
End Namespace
