' Describes to Entity Framework how InstrumentEntity maps onto the Instruments table. It sets the
' key, caps the length of six string properties, and gives the column behind each property. It
' also sets up two one-to-many links, to instrument-group rows and to department rows. All of it
' runs in the constructor, so the configuration only applies once an instance is given to the
' model builder before the model is built.
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class InstrumentEntityMap
        Inherits EntityTypeConfiguration(Of InstrumentEntity)
        ''' <summary>
        ''' Entity Framework checks these length caps during SaveChanges validation, so a Name
        ''' longer than 50 characters makes the save fail rather than reaching the database.
        ''' </summary>
        <ExcludeFromCodeCoverage()>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.InstrumentId)

            ' Properties
            Me.Property(Function(t) t.Name).HasMaxLength(50)
            Me.Property(Function(t) t.Code).HasMaxLength(15)
            Me.Property(Function(t) t.Party1).HasMaxLength(20)
            Me.Property(Function(t) t.Party2).HasMaxLength(20)
            Me.Property(Function(t) t.DocLabel).HasMaxLength(256)
            Me.Property(Function(t) t.DocumentLabel2).HasMaxLength(256)


            ' Table & Column Mappings
            Me.ToTable("Instruments")
            ' Every property gets an explicit column name, so renaming a property in the entity
            ' leaves its column unchanged. Most columns match the property name except that ID is
            ' written in capitals, as in InstrumentId to InstrumentID.
            Me.Property(Function(t) t.InstrumentId).HasColumnName("InstrumentID")
            Me.Property(Function(t) t.BookTypeId).HasColumnName("BookTypeID")
            Me.Property(Function(t) t.FeeStructureId).HasColumnName("FeeStructureID")
            Me.Property(Function(t) t.Name).HasColumnName("Name")
            Me.Property(Function(t) t.Code).HasColumnName("Code")
            Me.Property(Function(t) t.IsDocumentType).HasColumnName("IsDocumentType")
            Me.Property(Function(t) t.Party1).HasColumnName("Party1")
            Me.Property(Function(t) t.Party2).HasColumnName("Party2")
            Me.Property(Function(t) t.Active).HasColumnName("Active")
            Me.Property(Function(t) t.CanRelease).HasColumnName("CanRelease")
            Me.Property(Function(t) t.Restricted).HasColumnName("Restricted")
            Me.Property(Function(t) t.FieldGroupId).HasColumnName("FieldGroupID")
            Me.Property(Function(t) t.ShowMainTab).HasColumnName("ShowMainTab")
            Me.Property(Function(t) t.ShowNotesTab).HasColumnName("ShowNotesTab")
            Me.Property(Function(t) t.ShowFeeTab).HasColumnName("ShowFeeTab")
            Me.Property(Function(t) t.ShowRelatingTab).HasColumnName("ShowRelatingTab")
            Me.Property(Function(t) t.ShowLegalsTab).HasColumnName("ShowLegalsTab")
            Me.Property(Function(t) t.ShowExtendedTab).HasColumnName("ShowExtendedTab")
            Me.Property(Function(t) t.ShowAssessorTab).HasColumnName("ShowAssessorTab")
            Me.Property(Function(t) t.ShowCollateralTab).HasColumnName("ShowCollateralTab")
            Me.Property(Function(t) t.DocLabel).HasColumnName("DocLabel")
            Me.Property(Function(t) t.LienSearch).HasColumnName("LienSearch")
            Me.Property(Function(t) t.WorkflowSchemaId).HasColumnName("WorkflowSchemaID")
            ' This is the one place where the wording differs: DocumentLabel2 reads and writes the
            ' DocLabel2 column.
            Me.Property(Function(t) t.DocumentLabel2).HasColumnName("DocLabel2")
            Me.Property(Function(t) t.SalesReport).HasColumnName("SalesReport")

            ' The column starts with a lowercase e while the property starts with a capital E, and
            ' ERecordingSchemaId below follows the same pattern.
            Me.Property(Function(t) t.ERecord).HasColumnName("eRecord")
            Me.Property(Function(t) t.MortgageRegistration).HasColumnName("MortgageRegistration")
            Me.Property(Function(t) t.PT55).HasColumnName("PT55")
            Me.Property(Function(t) t.FileNumberGroupId).HasColumnName("FileNumberGroupID")
            Me.Property(Function(t) t.HasLabelsDefined).HasColumnName("HasLabelsDefined")
            Me.Property(Function(t) t.ERecordingSchemaId).HasColumnName("eRecordingSchemaID")
            Me.Property(Function(t) t.ExportToiDoc).HasColumnName("ExportToiDoc")

            ' Vital Records
            Me.Property(Function(t) t.ShowBirthTab).HasColumnName("ShowBirthTab")
            Me.Property(Function(t) t.ShowDeathTab).HasColumnName("ShowDeathTab")
            Me.Property(Function(t) t.ShowCPLTab).HasColumnName("ShowCPLTab")
            Me.Property(Function(t) t.ShowBusinessRegistrationTab).HasColumnName("ShowBusinessRegistrationTab")

            ' One instrument has many InstrumentGroupInstrumentEntity rows, found through their
            ' InstrumentId. WithOptional with no argument means the join row has no navigation
            ' back to the instrument and may exist without one.
            Me.HasMany(Of InstrumentGroupInstrumentEntity)(Function(model As InstrumentEntity) model.InstrumentGroups).WithOptional().HasForeignKey(Function(model As InstrumentGroupInstrumentEntity) model.InstrumentId)
            ' The link to departments has the same shape, but the foreign-key property on
            ' DepartmentInstrumentEntity is spelled InstrumentID, and it has to be referenced by
            ' that exact name.
            Me.HasMany(Of DepartmentInstrumentEntity)(Function(model As InstrumentEntity) model.DepartmentInstruments).WithOptional().HasForeignKey(Function(model As DepartmentInstrumentEntity) model.InstrumentID)

        End Sub
    End Class
End Namespace
