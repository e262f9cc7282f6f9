' Defines the Entity Framework context for the auditing database, whose model holds one mapped set
' of audit records. Database initialization is disabled once for the type, and the single mapping
' is registered when the model is first built.
Imports System.Data.Entity
Imports System.Data.Entity.Core.EntityClient
Imports DocuProCommon.Entities.DocuproAuditing

Namespace Data
   Public Class DocuproAuditingDataContext
      Inherits DbContext

#Region "Overrides of OnModelCreating"
#Region "Constructors"

      <CodeAnalysis.ExcludeFromCodeCoverage>
      Shared Sub New()
         Database.SetInitializer(Of DocuproAuditingDataContext)(Nothing)
      End Sub

      <CodeAnalysis.ExcludeFromCodeCoverage>
      Public Sub New()
      End Sub

      <CodeAnalysis.ExcludeFromCodeCoverage>
      Public Sub New(connectionString As String)
         MyBase.New(connectionString)

         Database.CommandTimeout = 150
      End Sub

      <CodeAnalysis.ExcludeFromCodeCoverage>
      Public Sub New(entityConnection As EntityConnection)
         MyBase.New(entityConnection.ConnectionString)

         Database.CommandTimeout = 150
      End Sub

#End Region
      <CodeAnalysis.ExcludeFromCodeCoverage>
      Protected Overrides Sub OnModelCreating(modelBuilder As DbModelBuilder)
         modelBuilder.Configurations.Add(New Mapping.DocuproAuditing.AuditRecordEntityMap())
      End Sub

#End Region

      Public Property AuditRecordEntities As DbSet(Of AuditRecordEntity)

   End Class
End Namespace
