' Stand-in for a SQL Server connection on the in-memory store (Effort): its text commands take SQL Server
' parameters (SqlParameter) as the code passes them, and RawSqlInterceptor gives their statements their effect.
Imports System.Data.Common
Imports Effort.Provider

''' <summary>
''' An Effort connection whose text commands (Database.ExecuteSqlCommand / SqlQuery) are <see cref="RawSqlCommand"/>s,
''' which keep any provider's parameters; Effort's own command takes only its own.
''' </summary>
Public Class SqlServerEffortConnection
    Inherits EffortConnection

    Protected Overrides Function CreateDbCommand() As DbCommand
        Return New RawSqlCommand() With {.Connection = Me}
    End Function

    Protected Overrides ReadOnly Property DbProviderFactory As DbProviderFactory
        Get
            Return SqlServerEffortProviderFactory.Instance
        End Get
    End Property

End Class

''' <summary>
''' The "Effort.Provider" factory a host names in App.config system.data/DbProviderFactories: its
''' connections are <see cref="SqlServerEffortConnection"/>s.
''' </summary>
Public Class SqlServerEffortProviderFactory
    Inherits DbProviderFactory
    Implements IServiceProvider

    Public Shared ReadOnly Instance As New SqlServerEffortProviderFactory()

    Public Overrides Function CreateConnection() As DbConnection
        Return New SqlServerEffortConnection()
    End Function

    Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
        Return DirectCast(EffortProviderFactory.Instance, IServiceProvider).GetService(serviceType)
    End Function

End Class
