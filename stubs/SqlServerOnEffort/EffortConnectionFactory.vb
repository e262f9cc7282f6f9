' Stand-in for SQL Server's connections: a plain connection string (not "name=...") opens on the in-memory store.
Imports System.Data.Common
Imports System.Data.Entity.Infrastructure

''' <summary>
''' A host's default connection factory (App.config entityFramework/defaultConnectionFactory): a
''' context given a plain connection string, not "name=...", opens it on the in-memory store rather
''' than on SQL Server, as IDocMasterDBContext() does with the "Master" string.
''' </summary>
Public Class EffortConnectionFactory
    Implements IDbConnectionFactory

    Public Function CreateConnection(nameOrConnectionString As String) As DbConnection Implements IDbConnectionFactory.CreateConnection
        Return New SqlServerEffortConnection() With {.ConnectionString = nameOrConnectionString}
    End Function

End Class
