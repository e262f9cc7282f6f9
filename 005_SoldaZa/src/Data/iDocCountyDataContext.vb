' Gives Entity Framework 6 access to the iDocCounty database tables through a single DbContext.
' Callers pick a constructor to supply the connection, then query or save through the typed DbSet
' properties. The first use of the context triggers OnModelCreating, which binds each entity class
' to its mapping class. The shared constructor runs before any instance exists and turns off
' schema initialization, so the context works against an existing database. IsSqlParameterNull is
' a standalone helper that uses no context state.
Imports System.Data.Entity
Imports System.Data.Entity.Core.EntityClient
Imports System.Data.Entity.Infrastructure
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities.iDocCounty
Imports SoldaZa.Data.Mapping.iDocCounty

Namespace Data
Public Class iDocCountyDataContext
  Inherits DbContext

  ''' <summary>
  ''' Reads the connection from the PrimaryConnectionString setting and, unlike the other
  ''' constructors, leaves the command timeout at the provider default.
  ''' </summary>
  <ExcludeFromCodeCoverage>
  Public Sub New()
    MyBase.New(My.Settings.PrimaryConnectionString)
  End Sub

  ''' <summary>
  ''' Passing Nothing as the initializer stops EF from creating, checking or migrating the schema on
  ''' first use. Being Shared, it runs once per app domain before the first instance is built.
  ''' </summary>
  <ExcludeFromCodeCoverage>
  Shared Sub New()
    Database.SetInitializer(Of iDocCountyDataContext)(Nothing)
  End Sub

  <ExcludeFromCodeCoverage>
  Public Sub New(ByVal connectionString As String)
    MyBase.New(connectionString)
    ' Sets 150 seconds per command, which applies to queries and SaveChanges issued through this
    ' context.
    Database.CommandTimeout = 150
  End Sub

  <ExcludeFromCodeCoverage>
  Public Sub New(ByVal entityConnection As EntityConnection)
    ' Only the EntityConnection's connection string is read; the connection object itself is
    ' neither used nor owned by the context.
    MyBase.New(entityConnection.ConnectionString)
    Database.CommandTimeout = 150
  End Sub

  <ExcludeFromCodeCoverage>
  Public Sub New(ByVal sqlConnection As SqlConnection, ByVal contextOwnsConnection As Boolean)
    ' When contextOwnsConnection is True, disposing the context also disposes sqlConnection; when
    ' it is False, the caller must close it.
    MyBase.New(sqlConnection, contextOwnsConnection)
    Database.CommandTimeout = 150
  End Sub

  ''' <summary>
  ''' Adds no cleanup of its own; the base class releases the connection and tracked state.
  ''' </summary>
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    MyBase.Dispose(disposing)
  End Sub

  ''' <summary>
  ''' SqlTypes values such as SqlString implement INullable and report null through IsNull; any
  ''' other value counts as null only when it is Nothing or DBNull. Example: a parameter holding
  ''' SqlInt32.Null returns True, while one holding 0 returns False.
  ''' </summary>
  Public Function IsSqlParameterNull(ByVal param As SqlParameter) As Boolean
    Dim sqlValue As Object = param.SqlValue
    Dim nullableValue As INullable = TryCast(sqlValue, INullable)
    If nullableValue IsNot Nothing Then
      Return nullableValue.IsNull
    Else
      Return ((sqlValue Is Nothing) _
          OrElse (sqlValue = DBNull.Value))
    End If
  End Function

  ''' <summary>
  ''' EF calls this once per context type and caches the resulting model, so mapping changes take
  ''' effect only in a new app domain.
  ''' </summary>
  Protected Overrides Sub OnModelCreating(ByVal modelBuilder As DbModelBuilder)
    MyBase.OnModelCreating(modelBuilder)

    ' Each Add pairs an entity with its mapping configuration. An entity that has no registered
    ' map falls back to EF naming conventions for tables and columns.
    modelBuilder.Configurations.Add(Of ActivityEntity)(New ActivityEntityMap())
    modelBuilder.Configurations.Add(Of ActivityDetailEntity)(New ActivityDetailEntityMap())
    modelBuilder.Configurations.Add(Of AssessorNumberEntity)(New AssessorNumberEntityMap())
    modelBuilder.Configurations.Add(Of CollateralEntity)(New CollateralEntityMap())
    modelBuilder.Configurations.Add(Of CustomFieldEntity)(New CustomFieldEntityMap())
    modelBuilder.Configurations.Add(Of DocumentClassEntity)(New DocClasseEntityMap())
    modelBuilder.Configurations.Add(Of DocumentEntity)(New DocumentEntityMap())
    modelBuilder.Configurations.Add(Of EventLogEntity)(New EventLogEntityMap())
    modelBuilder.Configurations.Add(Of GovernmentLotEntity)(New GovernmentLotEntityMap())
    modelBuilder.Configurations.Add(Of HistoricalIndexEntity)(New HistoricalIndexEntityMap())
    modelBuilder.Configurations.Add(Of HistoricalIndexImageEntity)(New HistoricalIndexImageEntityMap())
    modelBuilder.Configurations.Add(Of ImageEntity)(New ImageEntityMap())
    modelBuilder.Configurations.Add(Of InstrumentEntity)(New InstrumentEntityMap())
    modelBuilder.Configurations.Add(Of KeyEntity)(New Mapping.iDocCounty.KeyEntityMap())
    modelBuilder.Configurations.Add(Of LegalEntity)(New LegalEntityMap())
    modelBuilder.Configurations.Add(Of OptionEntity)(New OptionEntityMap())
    modelBuilder.Configurations.Add(Of PartyEntity)(New PartyEntityMap())
    modelBuilder.Configurations.Add(Of RelatedDocumentEntity)(New RelatedDocEntityMap())
    modelBuilder.Configurations.Add(Of RoleEntity)(New RoleEntityMap())
    modelBuilder.Configurations.Add(Of RoleKeyEntity)(New RoleKeyEntityMap())
    modelBuilder.Configurations.Add(Of UserEntity)(New UserEntityMap())
    modelBuilder.Configurations.Add(Of UserSessionEntity)(New UserSessionEntityMap())
  End Sub

  ''' <summary>
  ''' The base DbContext constructor assigns these DbSet properties automatically because they have
  ''' public setters, so they are non-null after construction.
  ''' </summary>
  Public Property ActivityEntities As DbSet(Of ActivityEntity)
  Public Property ActivityDetailEntities As DbSet(Of ActivityDetailEntity)
  Public Property AssessorNumberEntities As DbSet(Of AssessorNumberEntity)
  Public Property CollateralEntities As DbSet(Of CollateralEntity)
  Public Property CustomFieldEntities As DbSet(Of CustomFieldEntity)
  Public Property DocumentClassEntities As DbSet(Of DocumentClassEntity)
  Public Property DocumentEntities As DbSet(Of DocumentEntity)
  Public Property EventLogEntities As DbSet(Of EventLogEntity)
  Public Property GovernmentLotEntities As DbSet(Of GovernmentLotEntity)
  Public Property HistoricalIndexEntities As DbSet(Of HistoricalIndexEntity)
  Public Property HistoricalIndexImageEntities As DbSet(Of HistoricalIndexImageEntity)
  Public Property ImageEntities As DbSet(Of ImageEntity)
  Public Property InstrumentEntities As DbSet(Of InstrumentEntity)
  Public Property KeyEntities As DbSet(Of KeyEntity)
  Public Property LegalEntities As DbSet(Of LegalEntity)
  Public Property OptionEntities As DbSet(Of OptionEntity)
  Public Property PartyEntities As DbSet(Of PartyEntity)
  Public Property RelatedDocumentEntities As DbSet(Of RelatedDocumentEntity)
  Public Property RoleEntities As DbSet(Of RoleEntity)
  Public Property RoleKeyEntities As DbSet(Of RoleKeyEntity)
  Public Property UserEntities As DbSet(Of UserEntity)
  Public Property UserSessionEntities As DbSet(Of UserSessionEntity)
End Class
End Namespace
