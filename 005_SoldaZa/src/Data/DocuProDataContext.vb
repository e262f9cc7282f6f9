' Sets up the Entity Framework 6 code-first context that the data layer uses to query and save the
' entity classes from the DocuProCommon.Entities namespace. The shared constructor turns off
' database initialization for this type once, before any instance exists. As a result, every
' instance constructor works against an existing database and never creates it or checks its
' schema. Each instance constructor picks how the connection is obtained, and all except the
' parameterless one raise the command timeout. The DbSet properties give one queryable,
' change-tracked set per entity type. OnModelCreating registers a mapping class for each type when
' EF first builds the model, and EF then caches that model for the context type.
#Region "Imports Statements"

Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Data.Entity
Imports System.Data.Entity.ModelConfiguration.Conventions

Imports DocuProCommon.Entities
Imports SoldaZa.Data.Mapping

#End Region

Namespace Data
    ''' <summary>
    ''' Inherits DbContext, so each instance is a unit of work. It tracks the entities it loads or
    ''' adds and writes their changes when SaveChanges is called. A DbContext instance is not
    ''' thread-safe, so it should not be shared across threads. It should be disposed when the work
    ''' is finished so that its connection and tracked state are released.
    ''' </summary>
    Public Class DocuProDataContext : Inherits DbContext

        ''' <summary>
        ''' The shared constructor runs once per application domain, before the first instance is
        ''' created. Because of this, the null initializer covers every constructor overload below.
        ''' Without it, EF6 would apply its default CreateDatabaseIfNotExists initializer on first
        ''' use. That initializer can try to create the database, or throw when the model stored in
        ''' an existing database does not match this one. ExcludeFromCodeCoverage only keeps the
        ''' member out of coverage results and has no effect at run time.
        ''' </summary>
        <Diagnostics.CodeAnalysis.ExcludeFromCodeCoverageAttribute()>
        Shared Sub New()

            ' calling SetInitializer with a null initializer
            ' disables database initialization

            Database.SetInitializer(Of DocuProDataContext)(Nothing)
        End Sub

        ''' <summary>
        ''' Takes its connection from the PrimaryConnectionString application setting. DbContext
        ''' reads that value either as a full connection string or, when it has the form name=...,
        ''' as the name of a connection string entry in the configuration file.
        ''' </summary>
        <Diagnostics.CodeAnalysis.ExcludeFromCodeCoverageAttribute()>
        Public Sub New()
            ' Unlike the other instance constructors, this one leaves Database.CommandTimeout
            ' unset. Commands from this instance therefore run with the provider's default timeout
            ' rather than 150 seconds. A caller that needs longer queries can use another overload
            ' or set Database.CommandTimeout after construction.
            MyBase.New(My.Settings.PrimaryConnectionString)
        End Sub

        ''' <summary>
        ''' Builds a context from an explicit string and does not read application settings. The
        ''' same name-or-connection-string rule as the parameterless constructor applies. DbContext
        ''' does not open a connection here; it opens one lazily on the first query or save.
        ''' </summary>
        <Diagnostics.CodeAnalysis.ExcludeFromCodeCoverageAttribute()>
        Public Sub New(ByVal connectionString As String)
            MyBase.New(connectionString)

            ' Database.CommandTimeout is measured in seconds, so 150 allows each command two and a
            ' half minutes (150 / 60 = 2.5) before it fails with a timeout. The setting covers
            ' queries, SaveChanges and raw SQL run through Database on this instance.
            Me.Database.CommandTimeout = 150
        End Sub

        ''' <summary>
        ''' Accepts an EntityConnection but reads only its ConnectionString. This context does not
        ''' keep, open or dispose the object itself; it builds its own connection from the string.
        ''' Any state of the passed connection, such as being open or enlisted in a transaction,
        ''' does not carry over to this context.
        ''' </summary>
        <Diagnostics.CodeAnalysis.ExcludeFromCodeCoverageAttribute()>
        Public Sub New(ByVal entityConnection As Core.EntityClient.EntityConnection)
            MyBase.New(entityConnection.ConnectionString)

            ' Uses the same 150-second timeout as the string overload, so the two behave alike
            ' once constructed.
            Me.Database.CommandTimeout = 150
        End Sub

        ''' <summary>
        ''' Wraps an existing SqlConnection, which lets a caller share one connection, and any
        ''' transaction on it, with other ADO.NET code. When contextOwnsConnection is True,
        ''' disposing the context also disposes the connection. When it is False, the caller keeps
        ''' ownership and must dispose the connection after the context is done with it.
        ''' </summary>
        <Diagnostics.CodeAnalysis.ExcludeFromCodeCoverageAttribute()>
        Public Sub New(ByVal sqlConnection As SqlConnection, ByVal contextOwnsConnection As Boolean)
            ' EF uses the connection in the state it is given. If the connection is already open,
            ' the context leaves it open after each operation. If it is closed, the context opens
            ' it and closes it again around each operation.
            MyBase.New(sqlConnection, contextOwnsConnection)

            ' This value limits only how long each command may run. It does not change the
            ' SqlConnection's own ConnectionTimeout, which limits how long opening the connection
            ' may take.
            Me.Database.CommandTimeout = 150
        End Sub

        ''' <summary>
        ''' When an instance is constructed, DbContext finds every public DbSet property that has a
        ''' setter and assigns it. All of these properties are therefore set by the time the
        ''' constructor returns, with no initialization code of their own. Each set also adds its
        ''' entity type to the model. A LINQ query over a set is translated to SQL and runs only
        ''' when it is enumerated.
        ''' </summary>
        Public Property AccountEntities As DbSet(Of AccountEntity)
        Public Property AccountGroupEntities As DbSet(Of AccountGroupEntity)
        Public Property ActionItemEntities As DbSet(Of ActionItemEntity)
        Public Property AssessorNumberEntities As DbSet(Of AssessorNumberEntity)
        Public Property AutoIndexEntryLocationEntities As DbSet(Of AutoIndexEntryLocationEntity)
        Public Property AutoIndexFieldEntryEntities As DbSet(Of AutoIndexFieldEntryEntity)
        Public Property AutoIndexPromptEntities As DbSet(Of AutoIndexPromptEntity)
        Public Property AutoIndexPromptTypeEntities As DbSet(Of AutoIndexPromptTypeEntity)
        Public Property BirthAndDeathEntities As DbSet(Of BirthAndDeathEntity)
        Public Property BookEntities As DbSet(Of BookEntity)
        Public Property BookTypeEntities As DbSet(Of BookTypeEntity)
        Public Property BookVaultEntities As DbSet(Of BookVaultEntity)
        Public Property BookVaultImageEntities As DbSet(Of BookVaultImageEntity)
        Public Property BusinessRegistrationEntities As DbSet(Of BusinessRegistrationEntity)
        Public Property BusinessRegistrationOwnerEntities As DbSet(Of BusinessRegistrationOwnerEntity)
        Public Property CashDrawerEntities As DbSet(Of CashDrawerEntity)
        Public Property CheckoutEntities As DbSet(Of CheckoutEntity)
        Public Property CityEntities As DbSet(Of CityEntity)
        Public Property ClassEntities As DbSet(Of ClassEntity)
        Public Property CollateralEntities As DbSet(Of CollateralEntity)
        Public Property ConcealedPistolLicenseEntities As DbSet(Of ConcealedPistolLicenseEntity)

        ''' <summary>
        ''' Customer and custom-field sets appear here in a different order from their registrations
        ''' in OnModelCreating. EF matches sets and maps by entity type, not by position, so order
        ''' in either list has no effect.
        ''' </summary>
        Public Property CustomerEntities As DbSet(Of CustomerEntity)
        Public Property CustomerGroupEntities As DbSet(Of CustomerGroupEntity)
        Public Property CustomFieldEntities As DbSet(Of CustomFieldEntity)
        Public Property CustomFieldGroupEntities As DbSet(Of CustomFieldGroupEntity)
        Public Property CustomFieldValueEntities As DbSet(Of CustomFieldValueEntity)
        Public Property DashboardEntities As DbSet(Of DashboardEntity)

        Public Property DepartmentEntities As DbSet(Of DepartmentEntity)
        Public Property DepartmentInstrumentEntities As DbSet(Of DepartmentInstrumentEntity)
        Public Property DocumentEntities As DbSet(Of DocumentEntity)
        Public Property DocumentCheckoutEntities As DbSet(Of DocumentCheckoutEntity)
        Public Property DocumentClassEntities As DbSet(Of DocumentClassEntity)
        Public Property DocumentInstrumentEntities As DbSet(Of DocumentInstrumentEntity)

        Public Property EPackageEntities As DbSet(Of EPackageEntity)
        Public Property EPackageDocumentEntities As DbSet(Of EPackageDocumentEntity)
        Public Property EPackageDocumentTaxEntities As DbSet(Of EPackageDocumentTaxEntity)
        Public Property EPackageHistoryEntities As DbSet(Of EPackageHistoryEntity)
        Public Property EPackageImageEntities As DbSet(Of EPackageImageEntity)
        Public Property EPackageRejectionEntities As DbSet(Of EPackageRejectionEntity)
        Public Property EPackageStatusEntities As DbSet(Of EPackageStatusEntity)
        Public Property EPackageXmlEntities As DbSet(Of EPackageXmlEntity)
        Public Property ERecordingEntities As DbSet(Of ERecordingEntity)
        Public Property ERecordingDocTempFieldTypeEntities As DbSet(Of ERecordingDocTempFieldTypeEntity)

        ''' <summary>
        ''' Entities loaded through one instance are tracked only by that instance. To save them
        ''' through another instance, they must be attached to it or have their state set there.
        ''' </summary>
        Public Property ErrorLogEntities As DbSet(Of ErrorLogEntity)
        Public Property ERejectionReasonEntities As DbSet(Of ERejectionReasonEntity)
        Public Property EVendorEntities As DbSet(Of EVendorEntity)
        Public Property EventLogEntities As DbSet(Of EventLogEntity)
        Public Property EventLogFieldEntities As DbSet(Of EventLogFieldEntity)
        Public Property EventLogReceiptDetailsEntities As DbSet(Of EventLogReceiptDetailsEntity)
        Public Property ExportProfileEntities As DbSet(Of ExportProfileEntity)
        Public Property ExcludedOptionEntities As DbSet(Of ExcludedOptionEntity)

        Public Property FeeInputEntities As DbSet(Of FeeInputEntity)
        Public Property FeeItemEntities As DbSet(Of FeeItemEntity)
        Public Property FeeStructureEntities As DbSet(Of FeeStructureEntity)
        Public Property FieldOptionEntities As DbSet(Of FieldOptionEntity)
        Public Property FileNumberGroupEntities As DbSet(Of FileNumberGroupEntity)
        Public Property FormOptionEntities As DbSet(Of FormOptionEntity)

        Public Property GovernmentLotEntities As DbSet(Of GovernmentLotEntity)
        Public Property GridViewEntities As DbSet(Of GridViewEntity)
        Public Property GridViewTypeEntities As DbSet(Of GridViewTypeEntity)
        Public Property GroupEntities As DbSet(Of GroupEntity)

        Public Property HistoricalIndexImageEntities As DbSet(Of HistoricalIndexImageEntity)
        Public Property HistoricalIndexListingEntities As DbSet(Of HistoricalIndexListingEntity)
        Public Property HistoricalIndexRecordSyncQueueEntities As DbSet(Of HistoricalIndexRecordSyncQueueEntity)
        Public Property HolidayEntities As DbSet(Of HolidayEntity)

        Public Property ImageEntities As DbSet(Of ImageEntity)
        Public Property ImageTypeEntities As DbSet(Of ImageTypeEntity)

        Public Property InstrumentFormEntities As DbSet(Of InstrumentFormEntity)
        Public Property InstrumentGroupEntities As DbSet(Of InstrumentGroupEntity)
        Public Property InstrumentGroupInstrumentEntities As DbSet(Of InstrumentGroupInstrumentEntity)
        Public Property InstrumentEntities As DbSet(Of InstrumentEntity)

        Public Property JurisdictionEntities As DbSet(Of JurisdictionEntity)

        Public Property KeyEntities As DbSet(Of KeyEntity)
        Public Property KeyGroupEntities As DbSet(Of KeyGroupEntity)

        Public Property LegalEntities As DbSet(Of LegalEntity)
        Public Property LicenseKeyEntities As DbSet(Of LicenseKeyEntity)

        ''' <summary>
        ''' Several marriage sets below have property names that do not match their entity type
        ''' names. Callers must use each property name exactly as it stands.
        ''' </summary>
        Public Property MaritalStatusEntities As DbSet(Of MaritalStatusEntity)
        Public Property MarriageCeremonyTypeEntities As DbSet(Of MarriageCeremonyTypeEntity)
        Public Property MarriageEndReasonEntities As DbSet(Of MarriageEndReasonEntity)
        Public Property MarriageFieldEntities As DbSet(Of MarriageFieldEntity)
        Public Property MarriageFieldTypeEntities As DbSet(Of MarriageFieldTypeEntity)
        Public Property MarriageGenderEntities As DbSet(Of MarriageGenderEntity)
        Public Property MarriagePartyEntities As DbSet(Of MarriagePartyEntity)
        Public Property MarriagePartyParentEntities As DbSet(Of MarriagePartyParentEntity)
        ''' <summary>
        ''' The property name MarriagePartyRaceEntities differs from its entity type
        ''' MarriagePartyRacesEntity. Queries use the property name as written, while the mapping
        ''' class in OnModelCreating follows the type name.
        ''' </summary>
        Public Property MarriagePartyRaceEntities As DbSet(Of MarriagePartyRacesEntity)
        Public Property MarriageProofTypeEntities As DbSet(Of MarriageProofTypeEntity)
        Public Property MarriageRaceEntities As DbSet(Of MarriageRaceEntity)
        Public Property MarriageLicenseEntities As DbSet(Of MarriageLicenseEntity)
        Public Property MarriageStateEntities As DbSet(Of MarriageStateEntity)
        Public Property MarriageStateFieldEntities As DbSet(Of MarriageStateFieldEntity)
        Public Property MarriageWitnesseEntities As DbSet(Of MarriageWitnesseEntity)

        Public Property MenuItemEntities As DbSet(Of MenuItemEntity)
        Public Property MenuItemTypeEntities As DbSet(Of MenuItemTypeEntity)

        Public Property OptionEntities As DbSet(Of OptionEntity)

        ''' <summary>
        ''' Find on any of these sets first checks the entities this instance already tracks and
        ''' queries the database only on a miss. Repeated lookups by key within one instance
        ''' therefore avoid extra round trips.
        ''' </summary>
        Public Property PartyAddressEntities As DbSet(Of PartyAddressEntity)
        Public Property PartyEntities As DbSet(Of PartyEntity)
        Public Property PartyLookupEntities As DbSet(Of PartyLookupEntity)
        Public Property PaymentTypeEntities As DbSet(Of PaymentTypeEntity)
        Public Property PrinterEntities As DbSet(Of PrinterEntity)
        Public Property PrintQueueEntities As DbSet(Of PrintQueueEntity)
        Public Property PrintQueueItemEntities As DbSet(Of PrintQueueItemEntity)
        Public Property PrintQueueStatusEntities As DbSet(Of PrintQueueStatusEntity)
        Public Property ProtectedVinEntities As DbSet(Of ProtectedVinEntity)
        Public Property Pt55Entities As DbSet(Of Pt55Entity)
        Public Property Pt55PartyNameEntities As DbSet(Of Pt55PartyNameEntity)

        ''' <summary>
        ''' Add on a set only marks the entity as Added. Nothing is written until SaveChanges, which
        ''' sends all pending changes on this instance inside one transaction.
        ''' </summary>
        Public Property ReceiptEntities As DbSet(Of ReceiptEntity)
        Public Property ReceiptAdjustmentTypeEntities As DbSet(Of ReceiptAdjustmentTypeEntity)
        Public Property ReceiptItemEntities As DbSet(Of ReceiptItemEntity)
        Public Property ReceiptInputEntities As DbSet(Of ReceiptInputEntity)
        Public Property RecorderTermHistoryEntities As DbSet(Of RecorderTermHistoryEntity)
        Public Property RecordSyncQueueEntities As DbSet(Of RecordSyncQueueEntity)
        Public Property ReceiptItemReturnToEntities As DbSet(Of ReceiptItemReturnToEntity)
        Public Property RelatedDocumentEntities As DbSet(Of RelatedDocumentEntity)
        Public Property ReportDefinitionEntities As DbSet(Of ReportDefinitionEntity)
        Public Property ReportSubDefinitionEntities As DbSet(Of ReportSubDefinitionEntity)
        Public Property ReturnMethodEntities As DbSet(Of ReturnMethodEntity)
        Public Property ReturnValidationBatchEntities As DbSet(Of ReturnValidationBatchEntity)
        Public Property ReturnValidationBatchDocumentEntities As DbSet(Of ReturnValidationBatchDocumentEntity)
        Public Property RoleEntities As DbSet(Of RoleEntity)
        Public Property RoleKeyEntities As DbSet(Of RoleKeyEntity)

        Public Property SectionTemplateEntities As DbSet(Of SectionTemplateEntity)
        Public Property SecurityPaperPrintEntities As DbSet(Of SecurityPaperPrintEntity)
        Public Property ServerInfoEntities As DbSet(Of ServerInfoEntity)
        Public Property SourceEntities As DbSet(Of SourceEntity)
        Public Property SourceReturnMethodsEntities As DbSet(Of SourceReturnMethodsEntity)
        Public Property StateEntities As DbSet(Of StateEntity)
        Public Property SubdivisionEntities As DbSet(Of SubdivisionEntity)
        Public Property SubdivisionAliasEntities As DbSet(Of SubdivisionAliasEntity)
        ''' <summary>
        ''' SyncActionsEntities, SyncItemTypesEntities and SyncProcessesEntities have plural names
        ''' over singular entity types. Only the property names are visible to callers, so renaming
        ''' a property breaks every caller that uses it.
        ''' </summary>
        Public Property SyncActionsEntities As DbSet(Of SyncActionEntity)
        Public Property SyncItemTypesEntities As DbSet(Of SyncItemTypeEntity)
        Public Property SyncProcessesEntities As DbSet(Of SyncProcessEntity)
        Public Property SubdivisionUnitEntities As DbSet(Of SubdivisionUnitEntity)

        Public Property TemporaryERecordingDocumentFieldEntities As DbSet(Of TemporaryERecordingDocumentFieldEntity)
        Public Property TitleBodyTypeEntities As DbSet(Of TitleBodyTypeEntity)
        Public Property TitleBrandEntities As DbSet(Of TitleBrandEntity)
        Public Property TitleColorEntities As DbSet(Of TitleColorEntity)
        Public Property TitleEntities As DbSet(Of TitleEntity)
        Public Property TitleMakeEntities As DbSet(Of TitleMakeEntity)
        Public Property TitleModelEntities As DbSet(Of TitleModelEntity)
        Public Property TitleOdometerFlagEntities As DbSet(Of TitleOdometerFlagEntity)
        ''' <summary>
        ''' TitlesEventLogEntities has a plural Titles over the singular TitleEventLogEntity type.
        ''' Its map below, TitleEventLogEntityMap, follows the type name.
        ''' </summary>
        Public Property TitlesEventLogEntities As DbSet(Of TitleEventLogEntity)
        Public Property TitleLienEntities As DbSet(Of TitleLienEntity)
        Public Property TorrensCertificateEntities As DbSet(Of TorrensCertificateEntity)
        Public Property TorrensCertificateTypeEntities As DbSet(Of TorrensCertificateTypeEntity)
        Public Property TorrensCertificateInternalTypeEntities As DbSet(Of TorrensCertificateInternalTypeEntity)
        Public Property TorrensConsiderationTypeEntities As DbSet(Of TorrensConsiderationTypeEntity)
        Public Property TorrensMemorialEntities As DbSet(Of TorrensMemorialEntity)
        Public Property TorrensTransferEntities As DbSet(Of TorrensTransferEntity)
        Public Property TownshipRangeSectionEntities As DbSet(Of TownshipRangeSectionEntity)
        Public Property TransactionEntities As DbSet(Of TransactionEntity)

        ''' <summary>
        ''' Entities returned from these sets are tracked by default. Calling AsNoTracking on a
        ''' read-only query skips tracking, which keeps a long-lived instance from accumulating
        ''' entities.
        ''' </summary>
        Public Property UserEntities As DbSet(Of UserEntity)
        ''' <summary>
        ''' The entity type here is the singular UserDashboardWidgetEntity, while the map registered
        ''' in OnModelCreating is named UserDashboardWidgetsEntityMap, with a plural Widgets.
        ''' </summary>
        Public Property UserDashboardWidgetEntities As DbSet(Of UserDashboardWidgetEntity)
        Public Property UserDepartmentEntities As DbSet(Of UserDepartmentEntity)
        Public Property UserEmailAddressEntities As DbSet(Of UserEmailAddressEntity)
        Public Property UserPrintEntities As DbSet(Of UserPrintEntity)
        Public Property UserRoleEntities As DbSet(Of UserRoleEntity)
        Public Property UserStampEntities As DbSet(Of UserStampEntity)
        Public Property UserWorkflowTaskEntities As DbSet(Of UserWorkflowTaskEntity)

        Public Property WidgetEntities As DbSet(Of WidgetEntity)
        Public Property WidgetCatalogEntities As DbSet(Of WidgetCatalogEntity)
        Public Property WidgetCatalogWidgetEntities As DbSet(Of WidgetCatalogWidgetEntity)

        Public Property WorkflowFieldEntities As DbSet(Of WorkflowFieldEntity)
        Public Property WorkflowSchemaEntities As DbSet(Of WorkflowSchemaEntity)
        Public Property WorkflowSchemaFieldEntities As DbSet(Of WorkflowSchemaFieldEntity)
        Public Property WorkflowSchemaTaskEntities As DbSet(Of WorkflowSchemaTaskEntity)
        Public Property WorkflowStepEntities As DbSet(Of WorkflowStepEntity)
        Public Property WorkflowTaskEntities As DbSet(Of WorkflowTaskEntity)
        Public Property WorkflowTaskActionItemEntities As DbSet(Of WorkflowTaskActionItemEntity)
        Public Property WorkflowTaskOptionValueEntities As DbSet(Of WorkflowTaskOptionValueEntity)
        Public Property WorkflowTaskOptionEntities As DbSet(Of WorkflowTaskOptionEntity)
        Public Property WorkflowTaskStepEntities As DbSet(Of WorkflowTaskStepEntity)

        Public Property WorkstationDetailEntities As DbSet(Of WorkstationDetailEntity)
        ''' <summary>
        ''' For every other entity type declared above, OnModelCreating registers a map whose name
        ''' is the type name with Map appended. The one exception is UserDashboardWidgetEntity,
        ''' whose map has a plural name.
        ''' </summary>
        Public Property ZipCodeEntities As DbSet(Of ZipCodeEntity)

        ''' <summary>
        ''' EF6 calls OnModelCreating only the first time a model is needed for this context type in
        ''' the application domain, then caches the resulting model. These registrations therefore
        ''' run once, not once per instance. Nothing configured here can vary by connection string
        ''' or by which constructor was used.
        ''' </summary>
        <Diagnostics.CodeAnalysis.ExcludeFromCodeCoverageAttribute()>
        Protected Overrides Sub OnModelCreating(modelBuilder As DbModelBuilder)

            ' Configurations.Add only collects each mapping object, and EF applies all of them
            ' when it builds the model. The order of the calls below has no effect on the model,
            ' and in places it differs from the order of the DbSet properties.
            modelBuilder.Configurations.Add(New AccountEntityMap())
            modelBuilder.Configurations.Add(New AccountGroupEntityMap())
            modelBuilder.Configurations.Add(New ActionItemEntityMap())
            modelBuilder.Configurations.Add(New AssessorNumberEntityMap())
            modelBuilder.Configurations.Add(New AutoIndexEntryLocationEntityMap())
            modelBuilder.Configurations.Add(New AutoIndexFieldEntryEntityMap())
            modelBuilder.Configurations.Add(New AutoIndexPromptEntityMap())
            modelBuilder.Configurations.Add(New AutoIndexPromptTypeEntityMap())
            modelBuilder.Configurations.Add(New BirthAndDeathEntityMap())
            modelBuilder.Configurations.Add(New BookEntityMap())
            modelBuilder.Configurations.Add(New BookTypeEntityMap())
            modelBuilder.Configurations.Add(New BookVaultEntityMap())
            modelBuilder.Configurations.Add(New BookVaultImageEntityMap())
            modelBuilder.Configurations.Add(New BusinessRegistrationEntityMap())
            modelBuilder.Configurations.Add(New BusinessRegistrationOwnerEntityMap())
            modelBuilder.Configurations.Add(New CashDrawerEntityMap())
            modelBuilder.Configurations.Add(New CheckoutEntityMap())
            modelBuilder.Configurations.Add(New CityEntityMap())
            modelBuilder.Configurations.Add(New ClassEntityMap())
            modelBuilder.Configurations.Add(New CollateralEntityMap())
            modelBuilder.Configurations.Add(New ConcealedPistolLicenseEntityMap())

            ' Each line pairs one entity type with its mapping class. A new entity type follows
            ' the same pattern: a DbSet property declared above plus a map registered in this
            ' method.
            modelBuilder.Configurations.Add(New CustomerEntityMap())
            modelBuilder.Configurations.Add(New CustomFieldEntityMap())
            modelBuilder.Configurations.Add(New CustomFieldGroupEntityMap())
            modelBuilder.Configurations.Add(New CustomerGroupEntityMap())
            modelBuilder.Configurations.Add(New CustomFieldValueEntityMap())
            modelBuilder.Configurations.Add(New DashboardEntityMap())

            modelBuilder.Configurations.Add(New DepartmentEntityMap())
            modelBuilder.Configurations.Add(New DepartmentInstrumentEntityMap())
            modelBuilder.Configurations.Add(New DocumentCheckoutEntityMap())
            modelBuilder.Configurations.Add(New DocumentClassEntityMap())
            modelBuilder.Configurations.Add(New DocumentInstrumentEntityMap())
            modelBuilder.Configurations.Add(New DocumentEntityMap())

            modelBuilder.Configurations.Add(New EPackageEntityMap())
            modelBuilder.Configurations.Add(New EPackageDocumentEntityMap())
            modelBuilder.Configurations.Add(New EPackageDocumentTaxEntityMap())
            modelBuilder.Configurations.Add(New EPackageImageEntityMap())
            modelBuilder.Configurations.Add(New EPackageStatusEntityMap())
            modelBuilder.Configurations.Add(New EPackageXmlEntityMap())
            modelBuilder.Configurations.Add(New ERecordingEntityMap())
            modelBuilder.Configurations.Add(New ERecordingDocTempFieldTypeEntityMap())

            ' The EPackageHistory and EPackageRejection maps sit apart from the other EPackage
            ' maps. They still join the same model, because the grouping in this method only
            ' affects layout.
            modelBuilder.Configurations.Add(New EPackageHistoryEntityMap())
            modelBuilder.Configurations.Add(New EPackageRejectionEntityMap())
            modelBuilder.Configurations.Add(New ERejectionReasonEntityMap())

            modelBuilder.Configurations.Add(New ErrorLogEntityMap())
            modelBuilder.Configurations.Add(New EVendorEntityMap())
            modelBuilder.Configurations.Add(New EventLogEntityMap())
            modelBuilder.Configurations.Add(New EventLogFieldEntityMap())
            modelBuilder.Configurations.Add(New EventLogReceiptDetailsEntityMap())
            modelBuilder.Configurations.Add(New ExcludedOptionEntityMap())
            modelBuilder.Configurations.Add(New ExportProfileEntityMap())

            modelBuilder.Configurations.Add(New FeeInputEntityMap())
            modelBuilder.Configurations.Add(New FeeItemEntityMap())
            modelBuilder.Configurations.Add(New FeeStructureEntityMap())
            modelBuilder.Configurations.Add(New FileNumberGroupEntityMap())
            modelBuilder.Configurations.Add(New FieldOptionEntityMap())
            modelBuilder.Configurations.Add(New FormOptionEntityMap())

            modelBuilder.Configurations.Add(New GovernmentLotEntityMap())
            modelBuilder.Configurations.Add(New GridViewEntityMap())
            modelBuilder.Configurations.Add(New GridViewTypeEntityMap())
            modelBuilder.Configurations.Add(New GroupEntityMap())

            modelBuilder.Configurations.Add(New HistoricalIndexImageEntityMap())
            modelBuilder.Configurations.Add(New HistoricalIndexListingEntityMap())
            modelBuilder.Configurations.Add(New HistoricalIndexRecordSyncQueueEntityMap())
            modelBuilder.Configurations.Add(New HolidayEntityMap())

            modelBuilder.Configurations.Add(New ImageEntityMap())
            modelBuilder.Configurations.Add(New ImageTypeEntityMap())

            modelBuilder.Configurations.Add(New InstrumentFormEntityMap())
            modelBuilder.Configurations.Add(New InstrumentGroupEntityMap())
            modelBuilder.Configurations.Add(New InstrumentGroupInstrumentEntityMap())
            modelBuilder.Configurations.Add(New InstrumentEntityMap())

            modelBuilder.Configurations.Add(New JurisdictionEntityMap())

            modelBuilder.Configurations.Add(New KeyEntityMap())
            modelBuilder.Configurations.Add(New KeyGroupEntityMap())

            modelBuilder.Configurations.Add(New LegalEntityMap())
            modelBuilder.Configurations.Add(New LicenseKeyEntityMap())

            modelBuilder.Configurations.Add(New MaritalStatusEntityMap())
            modelBuilder.Configurations.Add(New MarriageCeremonyTypeEntityMap())
            modelBuilder.Configurations.Add(New MarriageEndReasonEntityMap())
            modelBuilder.Configurations.Add(New MarriageFieldEntityMap())
            modelBuilder.Configurations.Add(New MarriageGenderEntityMap())
            modelBuilder.Configurations.Add(New MarriageLicenseEntityMap())
            modelBuilder.Configurations.Add(New MarriageFieldTypeEntityMap())
            modelBuilder.Configurations.Add(New MarriagePartyEntityMap())
            modelBuilder.Configurations.Add(New MarriagePartyParentEntityMap())
            modelBuilder.Configurations.Add(New MarriagePartyRacesEntityMap())
            modelBuilder.Configurations.Add(New MarriageProofTypeEntityMap())
            modelBuilder.Configurations.Add(New MarriageRaceEntityMap())
            modelBuilder.Configurations.Add(New MarriageStateEntityMap())
            modelBuilder.Configurations.Add(New MarriageStateFieldEntityMap())
            modelBuilder.Configurations.Add(New MarriageWitnesseEntityMap())

            modelBuilder.Configurations.Add(New MenuItemEntityMap())
            modelBuilder.Configurations.Add(New MenuItemTypeEntityMap())

            modelBuilder.Configurations.Add(New OptionEntityMap())

            modelBuilder.Configurations.Add(New PartyAddressEntityMap())
            modelBuilder.Configurations.Add(New PartyEntityMap())
            modelBuilder.Configurations.Add(New PartyLookupEntityMap())
            modelBuilder.Configurations.Add(New PaymentTypeEntityMap())
            modelBuilder.Configurations.Add(New PrinterEntityMap())
            modelBuilder.Configurations.Add(New PrintQueueEntityMap())
            modelBuilder.Configurations.Add(New PrintQueueItemEntityMap())
            modelBuilder.Configurations.Add(New PrintQueueStatusEntityMap())
            modelBuilder.Configurations.Add(New ProtectedVinEntityMap())
            modelBuilder.Configurations.Add(New Pt55EntityMap())
            modelBuilder.Configurations.Add(New Pt55PartyNameEntityMap())

            modelBuilder.Configurations.Add(New ReceiptEntityMap())
            modelBuilder.Configurations.Add(New ReceiptAdjustmentTypeEntityMap())
            modelBuilder.Configurations.Add(New ReceiptItemEntityMap())
            modelBuilder.Configurations.Add(New ReceiptInputEntityMap())
            modelBuilder.Configurations.Add(New ReceiptItemReturnToEntityMap())
            modelBuilder.Configurations.Add(New RecorderTermHistoryEntityMap())
            modelBuilder.Configurations.Add(New RecordSyncQueueEntityMap())
            modelBuilder.Configurations.Add(New RelatedDocumentEntityMap())
            modelBuilder.Configurations.Add(New ReportDefinitionEntityMap())
            modelBuilder.Configurations.Add(New ReportSubDefinitionEntityMap())
            modelBuilder.Configurations.Add(New ReturnMethodEntityMap())
            modelBuilder.Configurations.Add(New ReturnValidationBatchEntityMap())
            modelBuilder.Configurations.Add(New ReturnValidationBatchDocumentEntityMap())
            modelBuilder.Configurations.Add(New RoleEntityMap())
            modelBuilder.Configurations.Add(New RoleKeyEntityMap())

            ' StateEntityMap is registered ahead of the other maps starting with S, out of
            ' alphabetical order. Where it sits does not change the model.
            modelBuilder.Configurations.Add(New StateEntityMap())

            modelBuilder.Configurations.Add(New SectionTemplateEntityMap())
            modelBuilder.Configurations.Add(New SecurityPaperPrintEntityMap())
            modelBuilder.Configurations.Add(New ServerInfoEntityMap())
            modelBuilder.Configurations.Add(New SourceEntityMap())
            modelBuilder.Configurations.Add(New SourceReturnMethodsEntityMap())
            modelBuilder.Configurations.Add(New SubdivisionAliasEntityMap())
            modelBuilder.Configurations.Add(New SubdivisionEntityMap())
            modelBuilder.Configurations.Add(New SubdivisionUnitEntityMap())
            modelBuilder.Configurations.Add(New SyncActionEntityMap())
            modelBuilder.Configurations.Add(New SyncProcessEntityMap())
            modelBuilder.Configurations.Add(New SyncItemTypeEntityMap())

            modelBuilder.Configurations.Add(New TemporaryERecordingDocumentFieldEntityMap())
            modelBuilder.Configurations.Add(New TitleBodyTypeEntityMap())
            modelBuilder.Configurations.Add(New TitleBrandEntityMap())
            modelBuilder.Configurations.Add(New TitleColorEntityMap())
            modelBuilder.Configurations.Add(New TitleEntityMap())
            modelBuilder.Configurations.Add(New TitleMakeEntityMap())
            modelBuilder.Configurations.Add(New TitleModelEntityMap())
            modelBuilder.Configurations.Add(New TitleOdometerFlagEntityMap())
            modelBuilder.Configurations.Add(New TitleEventLogEntityMap())
            modelBuilder.Configurations.Add(New TitleLienEntityMap())
            modelBuilder.Configurations.Add(New TorrensCertificateEntityMap())
            modelBuilder.Configurations.Add(New TorrensCertificateTypeEntityMap())
            modelBuilder.Configurations.Add(New TorrensCertificateInternalTypeEntityMap())
            modelBuilder.Configurations.Add(New TorrensConsiderationTypeEntityMap())
            modelBuilder.Configurations.Add(New TorrensMemorialEntityMap())
            modelBuilder.Configurations.Add(New TorrensTransferEntityMap())
            modelBuilder.Configurations.Add(New TownshipRangeSectionEntityMap())
            modelBuilder.Configurations.Add(New TransactionEntityMap())

            modelBuilder.Configurations.Add(New UserEntityMap())
            ' The plural Widgets in this map name does not match the singular
            ' UserDashboardWidgetEntity set declared above. Code that looks up the map by the
            ' entity type name must account for this difference.
            modelBuilder.Configurations.Add(New UserDashboardWidgetsEntityMap())
            modelBuilder.Configurations.Add(New UserDepartmentEntityMap())
            modelBuilder.Configurations.Add(New UserEmailAddressEntityMap())
            modelBuilder.Configurations.Add(New UserPrintEntityMap())
            modelBuilder.Configurations.Add(New UserRoleEntityMap())
            modelBuilder.Configurations.Add(New UserStampEntityMap())
            modelBuilder.Configurations.Add(New UserWorkflowTaskEntityMap())

            modelBuilder.Configurations.Add(New WidgetEntityMap())
            modelBuilder.Configurations.Add(New WidgetCatalogEntityMap())
            modelBuilder.Configurations.Add(New WidgetCatalogWidgetEntityMap())

            modelBuilder.Configurations.Add(New WorkflowFieldEntityMap())
            modelBuilder.Configurations.Add(New WorkflowSchemaEntityMap())
            modelBuilder.Configurations.Add(New WorkflowSchemaFieldEntityMap())
            modelBuilder.Configurations.Add(New WorkflowSchemaTaskEntityMap())
            modelBuilder.Configurations.Add(New WorkflowStepEntityMap())
            modelBuilder.Configurations.Add(New WorkflowTaskActionItemEntityMap())
            modelBuilder.Configurations.Add(New WorkflowTaskEntityMap())
            modelBuilder.Configurations.Add(New WorkflowTaskOptionEntityMap())
            modelBuilder.Configurations.Add(New WorkflowTaskOptionValueEntityMap())
            modelBuilder.Configurations.Add(New WorkflowTaskStepEntityMap())

            modelBuilder.Configurations.Add(New WorkstationDetailEntityMap())
            ' This method only adds configurations and removes no conventions. EF6's default
            ' conventions therefore still apply to any property, key or relationship that a map
            ' leaves unconfigured.
            modelBuilder.Configurations.Add(New ZipCodeEntityMap())

        End Sub

    End Class

End Namespace
