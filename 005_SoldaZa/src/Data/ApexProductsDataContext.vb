' Defines the Entity Framework context for the Apex products database, exposing customers,
' products, versions, county server and workstation details, sync history and notification tables
' as queryable sets. The shared constructor turns off database initialization before any instance
' exists, and each instance constructor picks a connection source. The model is built by
' OnModelCreating from the mapping classes the first time the context type is used.
Imports System.Data.Entity
Imports System.Data.Entity.Core.EntityClient
Imports DocuProCommon.Entities.ApexProducts

Namespace Data
   Public Class ApexProductsDataContext
       Inherits DbContext

#Region "Overrides of OnModelCreating"
#Region "Constructors"

      <CodeAnalysis.ExcludeFromCodeCoverage>
      Shared Sub New()
         ' Passing Nothing disables initialization, so Entity Framework never creates, drops or
         ' checks the schema, and the database must already match the mappings.
         Database.SetInitializer(Of ApexProductsDataContext)(Nothing)
      End Sub

      <CodeAnalysis.ExcludeFromCodeCoverage>
      Public Sub New()
         ' Takes the connection string from application settings and, unlike the other
         ' constructors, leaves CommandTimeout at the provider default.
         MyBase.New(My.Settings.ApexProductsConnectionString)
      End Sub

      <CodeAnalysis.ExcludeFromCodeCoverage>
      Public Sub New(connectionString As String)
         MyBase.New(connectionString)

         ' Lets each command run for up to 150 seconds before timing out.
         Database.CommandTimeout = 150
      End Sub

      <CodeAnalysis.ExcludeFromCodeCoverage>
      Public Sub New(entityConnection As EntityConnection)
         ' Only the connection string is read from the EntityConnection, so the context opens its
         ' own connection rather than using the one passed in.
         MyBase.New(entityConnection.ConnectionString)

         Database.CommandTimeout = 150
      End Sub

#End Region
      <CodeAnalysis.ExcludeFromCodeCoverage>
      Protected Overrides Sub OnModelCreating(modelBuilder As DbModelBuilder)
         ' Every entity behind a DbSet below needs its map registered here, or Entity Framework
         ' falls back to convention-based table and column names.
         modelBuilder.Configurations.Add(New Mapping.ApexProducts.ApexCustomerEntityMap())
         modelBuilder.Configurations.Add(New Mapping.ApexProducts.ApexCustomerTypeEntityMap())
         modelBuilder.Configurations.Add(New Mapping.ApexProducts.ApexProductEntityMap())
         modelBuilder.Configurations.Add(New Mapping.ApexProducts.CountyServerInfoEntityMap())
         modelBuilder.Configurations.Add(New Mapping.ApexProducts.CountyWorkstationDetailEntityMap())
         modelBuilder.Configurations.Add(New Mapping.ApexProducts.CustomerProductEntityMap())
         modelBuilder.Configurations.Add(New Mapping.ApexProducts.CustomerUpdateLogEntityMap())
         modelBuilder.Configurations.Add(New Mapping.ApexProducts.HistoricalIndexSyncHistoryEntityMap())
         modelBuilder.Configurations.Add(New Mapping.ApexProducts.IDocSyncNotificationEntityMap())
         modelBuilder.Configurations.Add(New Mapping.ApexProducts.IDocSyncHistoryEntityMap())
         modelBuilder.Configurations.Add(New Mapping.ApexProducts.ProductVersionEntityMap())
         modelBuilder.Configurations.Add(New Mapping.ApexProducts.DocumentAlertNotificationEntityMap())
      End Sub

#End Region

      Public Property ApexCustomerEntities As DbSet(Of ApexCustomerEntity)
      Public Property ApexCustomerTypeEntities As DbSet(Of ApexCustomerTypeEntity)
      Public Property ApexProductEntities As DbSet(Of ApexProductEntity)
      Public Property CountyServerInfoEntities As DbSet(Of CountyServerInfoEntity)
      Public Property CountyWorkstationDetailEntities As DbSet(Of CountyWorkstationDetailEntity)
      Public Property CustomerProductEntities As DbSet(Of CustomerProductEntity)
      ''' <summary>
      ''' This set and IDocSyncNotificationEntities use types from DocuProCommon.Entities rather
      ''' than from the imported ApexProducts namespace.
      ''' </summary>
      Public Property CustomerUpdateLogEntities As DbSet(Of DocuProCommon.Entities.CustomerUpdateLogEntity)
      Public Property DocumentAlertNotificationEntities As DbSet(Of DocumentAlertNotificationEntity)
      Public Property HistoricalIndexSyncHistoryEntities As DbSet(Of HistoricalIndexSyncHistoryEntity)
      Public Property IDocSyncNotificationEntities As DbSet(Of DocuProCommon.Entities.IDocSyncNotificationEntity)
      Public Property IDocSyncHistoryEntities As DbSet(Of iDocSyncHistoryEntity)
      Public Property ProductVersionEntities As DbSet(Of ProductVersionEntity)

   End Class
End Namespace
