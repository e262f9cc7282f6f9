' Configures how Entity Framework stores MarriagePartyEntity in the MarriageParties table, with
' one fluent call per property inside the constructor. Each call sets the column name, the SQL
' type, whether the column accepts null and, for text, a varchar length. The map declares only
' columns and the key, with no relationships, so LicenseID, RaceID, ProofTypeID and similar
' columns are plain integers that EF does not check against other tables. EF validation checks the
' length limits and the required flags on SaveChanges, before anything reaches the database.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42106 ' Function doesn't return a value on all code paths

  ''' <summary>
  ''' Deriving from EntityTypeConfiguration lets the constructor call ToTable, HasKey and Property
  ''' on Me. The settings apply only once an instance is registered with a model builder.
  ''' </summary>
  Public Class MarriagePartyEntityMap
    Inherits EntityTypeConfiguration(Of MarriagePartyEntity)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleGetterSetter)>
    Public Sub New()

      Me.ToTable("MarriageParties")
      ' PartyId is the only key, so a context can track just one instance for each PartyId value.
      Me.HasKey(Function(x) x.PartyId)

      '  Identity
      Me.Property(Function(x) x.PartyId).HasColumnName("PartyID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
      ' LicenseID accepts null, so a party can be saved before it is linked to a license. No
      ' relationship is configured, so EF does not check that the number matches an existing
      ' license.
      Me.Property(Function(x) x.LicenseId).HasColumnName("LicenseID").IsOptional().HasColumnType("int")
      Me.Property(Function(x) x.Type).HasColumnName("Type").IsRequired().HasColumnType("int")

      '  Names
      Me.Property(Function(x) x.FirstName).HasColumnName("FirstName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(250)
      ' Middle names are limited to 150 characters, while first, last and maiden names allow 250.
      ' A 151-character middle name fails EF validation on save.
      Me.Property(Function(x) x.MiddleName).HasColumnName("MiddleName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
      ' IsUnicode(False) with varchar makes EF send these strings as non-Unicode parameters, so
      ' characters outside the database code page may not be stored as typed.
      Me.Property(Function(x) x.LastName).HasColumnName("LastName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(250)
      Me.Property(Function(x) x.MaidenName).HasColumnName("MaidenName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(250)

      '  Primary Address
      Me.Property(Function(x) x.Ssn).HasColumnName("SSN").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
      Me.Property(Function(x) x.Street).HasColumnName("Street").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
      Me.Property(Function(x) x.City).HasColumnName("City").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
      Me.Property(Function(x) x.State).HasColumnName("State").IsOptional().HasColumnType("int")
      ' Zip is text rather than a number, so leading zeros are kept and a ZIP+4 value such as
      ' 12345-6789 (10 characters) fits within the 50-character limit.
      Me.Property(Function(x) x.Zip).HasColumnName("Zip").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
      Me.Property(Function(x) x.Pob).HasColumnName("POB").IsOptional().HasColumnType("int")
      ' SQL datetime only accepts dates from 1753 onward, so a DateTime.MinValue here is rejected
      ' by the server on save, even though the column is optional.
      Me.Property(Function(x) x.Dob).HasColumnName("DOB").IsOptional().HasColumnType("datetime")
      Me.Property(Function(x) x.MarriageCount).HasColumnName("MarriageCount").IsOptional().HasColumnType("int")
      ' DateEnded is a real datetime, while ApproximateEndDate further down is free text. Nothing
      ' here keeps the two in agreement.
      Me.Property(Function(x) x.DateEnded).HasColumnName("DateEnded").IsOptional().HasColumnType("datetime")
      Me.Property(Function(x) x.Education).HasColumnName("Education").IsOptional().HasColumnType("int")
      Me.Property(Function(x) x.College).HasColumnName("College").IsOptional().HasColumnType("int")
      Me.Property(Function(x) x.PrevEndReasonId).HasColumnName("PrevEndReasonID").IsOptional().HasColumnType("int")
      '  Race
      Me.Property(Function(x) x.RaceId).HasColumnName("RaceID").IsOptional().HasColumnType("int")
      ' ProofTypeID has the same name as the key column of MarriageProofTypes, but no relationship
      ' is declared, so loading a party does not load its proof type.
      Me.Property(Function(x) x.ProofTypeId).HasColumnName("ProofTypeID").IsOptional().HasColumnType("int")
      Me.Property(Function(x) x.Birthplace).HasColumnName("Birthplace").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
      Me.Property(Function(x) x.CourtType).HasColumnName("CourtType").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
      Me.Property(Function(x) x.PrevMarriageLocation).HasColumnName("PrevMarriageLocation").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
      Me.Property(Function(x) x.County).HasColumnName("County").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
      Me.Property(Function(x) x.ProofDescription).HasColumnName("ProofDescription").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(250)
      Me.Property(Function(x) x.BirthName).HasColumnName("BirthName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
      ' This bit column accepts null, so it can hold true, false or no answer.
      Me.Property(Function(x) x.InCityLimits).HasColumnName("InCityLimits").IsOptional().HasColumnType("bit")

      '  Alternate Address
      Me.Property(Function(x) x.AlternateStreet).HasColumnName("AlternateStreet").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
      Me.Property(Function(x) x.AlternateCity).HasColumnName("AlternateCity").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
      Me.Property(Function(x) x.AlternateState).HasColumnName("AlternateState").IsOptional().HasColumnType("int")
      Me.Property(Function(x) x.AlternateZip).HasColumnName("AlternateZip").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
      Me.Property(Function(x) x.AltInCityLimits).HasColumnName("AltInCityLimits").IsOptional().HasColumnType("bit")
      ' AlternateCounty allows 150 characters, but the primary County allows only 100, so a name
      ' that fits here can fail validation in County.
      Me.Property(Function(x) x.AlternateCounty).HasColumnName("AlternateCounty").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)

      '  Tmj Names
      Me.Property(Function(x) x.AltFirstName).HasColumnName("AltFirstName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(250)
      Me.Property(Function(x) x.AltMiddleName).HasColumnName("AltMiddleName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
      Me.Property(Function(x) x.AltLastName).HasColumnName("AltLastName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
      Me.Property(Function(x) x.PrevFirstName).HasColumnName("PrevFirstName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(250)
      Me.Property(Function(x) x.PrevMiddleName).HasColumnName("PrevMiddleName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
      Me.Property(Function(x) x.PrevLastName).HasColumnName("PrevLastName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(250)

      ' HasFelonyConviction is required, unlike the other yes/no answers in this group, so every
      ' saved party carries true or false here. FelonyLocation stays optional.
      Me.Property(Function(x) x.HasFelonyConviction).HasColumnName("HasFelonyConviction").IsRequired().HasColumnType("bit")
      Me.Property(Function(x) x.FelonyLocation).HasColumnName("FelonyLocation").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(250)
      ' ApproximateEndDate is varchar(50), so partial dates such as a year alone can be stored,
      ' but nothing here parses or checks them.
      Me.Property(Function(x) x.ApproximateEndDate).HasColumnName("ApproximateEndDate").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
      Me.Property(Function(x) x.BirthCity).HasColumnName("BirthCity").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
      Me.Property(Function(x) x.BirthCounty).HasColumnName("BirthCounty").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
      Me.Property(Function(x) x.TelephoneNumber).HasColumnName("TelephoneNumber").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
      Me.Property(Function(x) x.EmailAddress).HasColumnName("EmailAddress").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
      Me.Property(Function(x) x.DivorcedLast30).HasColumnName("DivorcedLast30").IsOptional().HasColumnType("bit")
      Me.Property(Function(x) x.EitherMarried).HasColumnName("EitherMarried").IsOptional().HasColumnType("bit")
      Me.Property(Function(x) x.DelinquentSupport).HasColumnName("DelinquentSupport").IsOptional().HasColumnType("bit")
      Me.Property(Function(x) x.RelatedToApplicant).HasColumnName("RelatedToApplicant").IsOptional().HasColumnType("bit")
      Me.Property(Function(x) x.ProofAge).HasColumnName("ProofAge").IsOptional().HasColumnType("int")
      Me.Property(Function(x) x.Suffix).HasColumnName("Suffix").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(25)
      Me.Property(Function(x) x.Gender).HasColumnName("Gender").IsOptional().HasColumnType("int")
      Me.Property(Function(x) x.Classification).HasColumnName("Classification").IsOptional().HasColumnType("int")
      Me.Property(Function(x) x.PreviousPartner).HasColumnName("PreviousPartner").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(250)
      Me.Property(Function(x) x.IsFirstMarriage).HasColumnName("IsFirstMarriage").IsOptional().HasColumnType("bit")
      Me.Property(Function(x) x.OtherNotMarried).HasColumnName("OtherNotMarried").IsOptional().HasColumnType("bit")
      Me.Property(Function(x) x.VoluntaryContribution).HasColumnName("VoluntaryContribution").IsOptional().HasColumnType("bit")

      '  NVRA
      Me.Property(Function(x) x.PlaceOfBirthForeignState).HasColumnName("POBForeignState").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
      ' The ethnicity flags are required bits, so each must be saved as true or false, unlike the
      ' optional answers above.
      Me.Property(Function(x) x.PuertoRican).HasColumnName("PuertoRican").IsRequired().HasColumnType("bit")
      Me.Property(Function(x) x.OtherSpanish).HasColumnName("OtherSpanish").IsRequired().HasColumnType("bit")
      Me.Property(Function(x) x.Cuban).HasColumnName("Cuban").IsRequired().HasColumnType("bit")
      Me.Property(Function(x) x.Mexican).HasColumnName("Mexican").IsRequired().HasColumnType("bit")
      ' OtherHispanic is required text, so a null string fails EF validation even when no flag is
      ' set. The same applies to POBForeignState.
      Me.Property(Function(x) x.OtherHispanic).HasColumnName("OtherHispanic").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
      Me.Property(Function(x) x.NotHispanic).HasColumnName("NotHispanic").IsRequired().HasColumnType("bit")
      ' Nothing in the map ties these flags together, so NotHispanic and Mexican can both be true.
      Me.Property(Function(x) x.ChoseNotToAnswerEthnicity).HasColumnName("ChoseNotToAnswerEthnicity").IsRequired().HasColumnType("bit")

    End Sub

  End Class

End Namespace

#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths
