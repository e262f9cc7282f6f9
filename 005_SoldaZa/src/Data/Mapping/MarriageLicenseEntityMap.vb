' Describes to Entity Framework how marriage license records map onto the MarriageLicenses table:
' which property is the key, how long each text column may be, which columns may not be null, and
' which column each property reads and writes. The constructor only records settings. They take
' effect when the model is built from a context that uses this configuration. From then on they
' shape both the database schema and the validation that runs when changes are saved.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping

  Public Class MarriageLicenseEntityMap
    Inherits EntityTypeConfiguration(Of MarriageLicenseEntity)

    ''' <summary>
    ''' The attribute keeps this constructor out of code coverage figures, since it holds only
    ''' declarative mapping calls.
    ''' </summary>
    <Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
    Public Sub New()

      'Primary Key
      Me.HasKey(Function(t) t.LicenseID)

      'Properties
      Me.Property(Function(t) t.LicenseNumber).HasMaxLength(20)
      ' IsRequired makes IssuedByTitle a non-nullable column, and a save fails validation when it
      ' is Nothing. With the 150 limit, a 151-character title is rejected before any SQL is sent.
      Me.Property(Function(t) t.IssuedByTitle).IsRequired().HasMaxLength(150)
      ' Text properties that never get HasMaxLength in either block map to unlimited-length
      ' columns by convention. Dropping a property from this list therefore changes its column
      ' type.
      Me.Property(Function(t) t.IssuedByCounty).HasMaxLength(100)
      Me.Property(Function(t) t.CeremonyType).HasMaxLength(50)
      Me.Property(Function(t) t.MaritalStatus).HasMaxLength(50)
      Me.Property(Function(t) t.HowRelated).HasMaxLength(50)
      Me.Property(Function(t) t.CeremonyCity).HasMaxLength(100)
      Me.Property(Function(t) t.CeremonyCounty).HasMaxLength(100)
      Me.Property(Function(t) t.ReturnedByTitle).HasMaxLength(150)
      ' Residence and mail-to address parts share the same limits (250 for street and city, 20 for
      ' zip), so any address valid in one set also fits the other.
      Me.Property(Function(t) t.ResidenceStreet).HasMaxLength(250)
      Me.Property(Function(t) t.ResidenceCity).HasMaxLength(250)
      Me.Property(Function(t) t.ResidenceZip).HasMaxLength(20)
      Me.Property(Function(t) t.MarriageLocation).HasMaxLength(100)
      Me.Property(Function(t) t.RecordedByTitle).HasMaxLength(150)
      Me.Property(Function(t) t.MailToStreet).HasMaxLength(250)
      Me.Property(Function(t) t.MailToCity).HasMaxLength(250)
      Me.Property(Function(t) t.MailToZip).HasMaxLength(20)
      Me.Property(Function(t) t.CeremonyPerformedBy).HasMaxLength(150)
      Me.Property(Function(t) t.MOMSApplicationID).HasMaxLength(25)
      Me.Property(Function(t) t.MasterControlNumber).HasMaxLength(50)
      Me.Property(Function(t) t.ContactEmailAddress).HasMaxLength(100)
      ' ToTable can sit between the two property blocks because these calls only gather settings,
      ' and their order has no effect until the model is built.
      Me.ToTable("MarriageLicenses")

      'Table & Column Mappings
      Me.Property(Function(t) t.LicenseID).HasColumnName("LicenseID")
      ' Each call here works on the same property configuration as the length block above, so a
      ' column name and a length limit add together rather than replace each other. Naming every
      ' column explicitly also keeps the column fixed if a property is renamed.
      Me.Property(Function(t) t.LicenseNumber).HasColumnName("LicenseNumber")
      Me.Property(Function(t) t.ApplicationDate).HasColumnName("ApplicationDate")
      Me.Property(Function(t) t.MarriageDate).HasColumnName("MarriageDate")
      Me.Property(Function(t) t.IssuedBy).HasColumnName("IssuedBy")
      Me.Property(Function(t) t.IssuedByTitle).HasColumnName("IssuedByTitle")
      Me.Property(Function(t) t.IssuedByCounty).HasColumnName("IssuedByCounty")
      Me.Property(Function(t) t.PrintStats).HasColumnName("PrintStats")
      ' DocumentID is the one property whose column name differs from its own, so it reads and
      ' writes the DocID column.
      Me.Property(Function(t) t.DocumentID).HasColumnName("DocID")
      Me.Property(Function(t) t.ReceiptID).HasColumnName("ReceiptID")
      Me.Property(Function(t) t.CeremonyType).HasColumnName("CeremonyType")
      Me.Property(Function(t) t.AreApplicantsRelated).HasColumnName("AreApplicantsRelated")
      Me.Property(Function(t) t.MaritalStatus).HasColumnName("MaritalStatus")
      Me.Property(Function(t) t.HowRelated).HasColumnName("HowRelated")
      Me.Property(Function(t) t.CeremonyCity).HasColumnName("CeremonyCity")
      Me.Property(Function(t) t.CeremonyCounty).HasColumnName("CeremonyCounty")
      Me.Property(Function(t) t.RecordedDocID).HasColumnName("RecordedDocID")
      Me.Property(Function(t) t.CeremonyState).HasColumnName("CeremonyState")
      Me.Property(Function(t) t.ReturnedDate).HasColumnName("ReturnedDate")
      Me.Property(Function(t) t.ReturnedBy).HasColumnName("ReturnedBy")
      Me.Property(Function(t) t.ReturnedByTitle).HasColumnName("ReturnedByTitle")
      Me.Property(Function(t) t.ResidenceStreet).HasColumnName("ResidenceStreet")
      Me.Property(Function(t) t.ResidenceCity).HasColumnName("ResidenceCity")
      Me.Property(Function(t) t.ResidenceState).HasColumnName("ResidenceState")
      Me.Property(Function(t) t.ResidenceZip).HasColumnName("ResidenceZip")
      Me.Property(Function(t) t.HadCounseling).HasColumnName("HadCounseling")
      Me.Property(Function(t) t.IssueDate).HasColumnName("IssueDate")
      Me.Property(Function(t) t.MarriageLocation).HasColumnName("MarriageLocation")
      Me.Property(Function(t) t.RecordedDate).HasColumnName("RecordedDate")
      Me.Property(Function(t) t.RecordedBy).HasColumnName("RecordedBy")
      Me.Property(Function(t) t.RecordedByTitle).HasColumnName("RecordedByTitle")
      Me.Property(Function(t) t.MailToStreet).HasColumnName("MailToStreet")
      Me.Property(Function(t) t.MailToCity).HasColumnName("MailToCity")
      Me.Property(Function(t) t.MailToState).HasColumnName("MailToState")
      Me.Property(Function(t) t.MailToZip).HasColumnName("MailToZip")
      Me.Property(Function(t) t.CeremonyPerformedBy).HasColumnName("CeremonyPerformedBy")
      Me.Property(Function(t) t.MarriageType).HasColumnName("MarriageType")
      Me.Property(Function(t) t.FiveDayWaiver).HasColumnName("FiveDayWaiver")
      Me.Property(Function(t) t.ThreeDayWaiver).HasColumnName("ThreeDayWaiver")
      Me.Property(Function(t) t.IsResident).HasColumnName("IsResident")
      Me.Property(Function(t) t.MOMSApplicationID).HasColumnName("MOMSApplicationID")
      Me.Property(Function(t) t.MasterControlNumber).HasColumnName("MasterControlNumber")
      Me.Property(Function(t) t.ContactEmailAddress).HasColumnName("ContactEmailAddress")
      Me.Property(Function(t) t.LastModDateTime).HasColumnName("LastModDateTime")
      ' MarriageNotes is the only column pinned to varchar, a non-Unicode type, while the other
      ' text columns keep the provider's default type. It is also required and capped at 250 in
      ' this one chained call, which is why it has no entry in the length block.
      Me.Property(Function(t) t.MarriageNotes).HasColumnName("MarriageNotes").HasColumnType("varchar").HasMaxLength(250).IsRequired()

    End Sub

  End Class

End Namespace
