' Entity Framework 6 context over the "Master" database, exposing one DbSet per entity from
' DocuProCommon.Entities.iDocMaster for queries and saves. The shared constructor turns off
' database initialization before any instance is built. Each instance constructor then picks a
' connection string. On first use of the context type, Entity Framework calls OnModelCreating,
' which registers the mapping classes from SoldaZa.Data.Mapping.iDocMaster that define tables,
' keys and columns for those sets.
Imports System.Data.Entity
Imports SoldaZa.Data.Mapping.iDocMaster
Imports DocuProCommon.Entities.iDocMaster
Imports System.Configuration
Namespace Data

    Public Class IDocMasterDBContext
        Inherits DbContext

        ''' <summary>
        ''' Runs once per AppDomain, before the first instance. A Nothing initializer means Entity
        ''' Framework never creates, migrates or checks the schema, so the database must already
        ''' match the mapped model.
        ''' </summary>
        <Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
        Shared Sub New()
            Database.SetInitializer(Of IDocMasterDBContext)(Nothing)
        End Sub

        ''' <summary>
        ''' Looks up the "Master" entry in the application configuration. If that entry is absent,
        ''' the indexer returns Nothing and reading ConnectionString throws before the base
        ''' constructor runs. This overload does not set CommandTimeout, so the provider default
        ''' applies.
        ''' </summary>
        <Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
        Public Sub New()
            MyBase.New(ConfigurationManager.ConnectionStrings("Master").ConnectionString)
        End Sub

        ''' <summary>
        ''' Takes the connection string directly, which lets callers target a database other than
        ''' the configured "Master" one.
        ''' </summary>
        <Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
        Public Sub New(ByVal connectionString As String)
            MyBase.New(connectionString)
            ' CommandTimeout is in seconds. Commands from this instance may run up to 150 seconds
            ' before the provider aborts them.
            Me.Database.CommandTimeout = 150
        End Sub

        ''' <summary>
        ''' DbContext fills in these auto-properties when the context is constructed. Adding an
        ''' entity needs both a set here and a matching map registered in OnModelCreating, or its
        ''' table and column names fall back to conventions.
        ''' </summary>
        Public Property AccountEntities As DbSet(Of AccountEntity)
        Public Property APIEventEntities As DbSet(Of APIEventEntity)
        Public Property APIUserEntities As DbSet(Of APIUserEntity)
        Public Property BlockedRequestEntities As DbSet(Of BlockedRequestEntity)
        Public Property CountyEntities As DbSet(Of CountyEntity)
        Public Property CountyFieldEntities As DbSet(Of CountyFieldEntity)
        Public Property CountyGISAPIIntegrationEntities As DbSet(Of CountyGISAPIIntegrationEntity)
        Public Property DocumentAlertHistoryEntities As DbSet(Of DocumentAlertHistoryEntity)
        Public Property FAQEntities As DbSet(Of FaqEntity)
        Public Property FieldEntities As DbSet(Of FieldEntity)
        Public Property GISAPIRequestsEntities As DbSet(Of GISAPIRequestEntity)
        Public Property HistoryEntities As DbSet(Of HistoryEntity)
        Public Property LoginTrackingEntities As DbSet(Of LoginTrackingEntity)
        Public Property OrderEntities As DbSet(Of OrderEntity)
        Public Property PasswordChangeLogEntities As DbSet(Of PasswordChangeLogEntity)
        Public Property PasswordResetKeyEntities As DbSet(Of PasswordResetKeyEntity)
        Public Property PaymentSourceEntities As DbSet(Of PaymentSourceEntity)
        Public Property ProductPurchaseEntities As DbSet(Of ProductPurchaseEntity)
        Public Property PurchaseHistoryEntities As DbSet(Of PurchaseHistoryEntity)
        Public Property SiteTermEntities As DbSet(Of SiteTermEntity)
        Public Property StateEntities As DbSet(Of StateEntity)
        Public Property SubscriptionDefinitionEntities As DbSet(Of SubscriptionDefinitionEntity)
        Public Property SubscriptionEntities As DbSet(Of SubscriptionEntity)
        Public Property SubscriptionProductEntities As DbSet(Of SubscriptionProductEntity)
        Public Property SystemMessageEntities As DbSet(Of SystemMessageEntity)
        Public Property UserDocumentAlertSettingEntities As DbSet(Of UserDocumentAlertSettingEntity)
        Public Property UserDocumentAlertSettingFieldEntities As DbSet(Of UserDocumentAlertSettingFieldEntity)
        Public Property UserEntities As DbSet(Of UserEntity)
        Public Property UserRightEntities As DbSet(Of UserRightEntity)
        Public Property UserTermsAgreementEntities As DbSet(Of UserTermsAgreementEntity)

        ''' <summary>
        ''' Entity Framework calls this once per context type and caches the resulting model.
        ''' Changes here take effect only in a new AppDomain, not for later instances.
        ''' </summary>
        Protected Overrides Sub OnModelCreating(ByVal modelBuilder As DbModelBuilder)
            MyBase.OnModelCreating(modelBuilder)

            ' Each map is an explicit configuration for one entity type. Their order does not
            ' matter, but adding a configuration for the same entity type twice makes model
            ' building throw.
            modelBuilder.Configurations.Add(New AccountEntityMap())
            modelBuilder.Configurations.Add(New ApiEventEntityMap())
            modelBuilder.Configurations.Add(New ApiUserEntityMap())
            modelBuilder.Configurations.Add(New BlockedRequestEntityMap())
            modelBuilder.Configurations.Add(New CountyEntityMap())
            modelBuilder.Configurations.Add(New CountyFieldEntityMap())
            modelBuilder.Configurations.Add(New CountyGISAPIIntegrationEntityMap())
            modelBuilder.Configurations.Add(New DocumentAlertHistoryEntityMap())
            modelBuilder.Configurations.Add(New FaqEntityMap())
            modelBuilder.Configurations.Add(New FieldEntityMap())
            modelBuilder.Configurations.Add(New GISAPIRequestEntityMap())
            modelBuilder.Configurations.Add(New HistoryEntityMap())
            modelBuilder.Configurations.Add(New LoginTrackingEntityMap())
            modelBuilder.Configurations.Add(New OrderEntityMap())
            modelBuilder.Configurations.Add(New PasswordChangeLogEntityMap())
            modelBuilder.Configurations.Add(New PasswordResetKeyEntityMap())
            modelBuilder.Configurations.Add(New PaymentSourceEntityMap())
            modelBuilder.Configurations.Add(New ProductPurchaseEntityMap())
            modelBuilder.Configurations.Add(New PurchaseHistoryEntityMap())
            modelBuilder.Configurations.Add(New SiteTermEntityMap())
            modelBuilder.Configurations.Add(New StateEntityMap())
            modelBuilder.Configurations.Add(New SubscriptionDefinitionEntityMap())
            modelBuilder.Configurations.Add(New SubscriptionEntityMap())
            modelBuilder.Configurations.Add(New SubscriptionProductEntityMap())
            modelBuilder.Configurations.Add(New SystemMessageEntityMap())
            modelBuilder.Configurations.Add(New UserEntityMap())
            modelBuilder.Configurations.Add(New UserRightEntityMap())
            modelBuilder.Configurations.Add(New UserTermsAgreementEntityMap())
            modelBuilder.Configurations.Add(New UserDocumentAlertSettingEntityMap())
            modelBuilder.Configurations.Add(New UserDocumentAlertSettingFieldEntityMap())

        End Sub

    End Class
End Namespace
