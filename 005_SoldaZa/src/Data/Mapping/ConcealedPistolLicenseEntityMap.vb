' Maps the concealed pistol license entity onto the ConcealedPistolLicenses table through Entity
' Framework's fluent configuration, so all of the work happens in the constructor. The constructor
' first sets the key and the length limits for the text fields, then names the table and gives
' each property a column. Many properties are configured twice, once for length and once for
' column name. Entity Framework merges calls on the same property into one configuration, so the
' two blocks combine and their order does not matter.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities
Namespace Data.Mapping
  Public Class ConcealedPistolLicenseEntityMap
    Inherits EntityTypeConfiguration(Of ConcealedPistolLicenseEntity)

#Region " Constructor "
    ''' <summary>
    ''' The constructor only declares mapping rules and has no logic of its own, so it is left out
    ''' of coverage measurement.
    ''' </summary>
    <ExcludeFromCodeCoverage()>
    Public Sub New()
      'Primary key
      HasKey(Function(t) t.ConcealedPistolLicenseId)

      'Properites
      Me.Property(Function(t) t.FirstName).HasMaxLength(50)
      ' Each length limit sets the column size when the database is generated from the model, and
      ' it drives Entity Framework validation on save. For example, a 51-character FirstName fails
      ' validation before any SQL is sent.
      Me.Property(Function(t) t.MiddleName).HasMaxLength(50)
      Me.Property(Function(t) t.LastName).HasMaxLength(50)
      Me.Property(Function(t) t.Suffix).HasMaxLength(50)
      Me.Property(Function(t) t.PreviousName).HasMaxLength(75)
      ' Fifteen characters is enough for a formatted number such as "(555) 555-1234", which has 14
      ' characters.
      Me.Property(Function(t) t.DayPhone).HasMaxLength(15)
      ' SSN, driver license number and permit number are stored as text capped at 30 characters,
      ' so any formatting characters count toward the limit.
      Me.Property(Function(t) t.SSN).HasMaxLength(30)
      Me.Property(Function(t) t.DriverLicenseNumber).HasMaxLength(30)
      Me.Property(Function(t) t.PermitNumber).HasMaxLength(30)
      Me.Property(Function(t) t.ResidentAddress).HasMaxLength(200)
      Me.Property(Function(t) t.ResidentCity).HasMaxLength(75)
      ' Eleven characters fits a ZIP+4 code written with its hyphen, for example "12345-6789",
      ' which has 10 characters.
      Me.Property(Function(t) t.ResidentZip).HasMaxLength(11)
      Me.Property(Function(t) t.Race).HasMaxLength(20)
      ' Height is text rather than a number, and its value including any unit marks must fit in 5
      ' characters.
      Me.Property(Function(t) t.Height).HasMaxLength(5)
      Me.Property(Function(t) t.EyeColor).HasMaxLength(10)
      Me.Property(Function(t) t.HairColor).HasMaxLength(10)

      'Table
      ToTable("ConcealedPistolLicenses")

      'Columns
      Me.Property(Function(t) t.ConcealedPistolLicenseId).HasColumnName("ConcealedPistolLicenseId")
      ' Each column name matches its property name. The explicit mapping keeps the database column
      ' fixed if a property is later renamed in code. Properties with no length rule here, such as
      ' Status and BirthDate, take their column type from Entity Framework conventions for their
      ' CLR type.
      Me.Property(Function(t) t.Status).HasColumnName("Status")
      Me.Property(Function(t) t.FirstName).HasColumnName("FirstName")
      Me.Property(Function(t) t.MiddleName).HasColumnName("MiddleName")
      Me.Property(Function(t) t.LastName).HasColumnName("LastName")
      Me.Property(Function(t) t.Suffix).HasColumnName("Suffix")
      Me.Property(Function(t) t.BirthDate).HasColumnName("BirthDate")
      Me.Property(Function(t) t.PreviousName).HasColumnName("PreviousName")
      Me.Property(Function(t) t.DayPhone).HasColumnName("DayPhone")
      Me.Property(Function(t) t.SSN).HasColumnName("SSN")
      Me.Property(Function(t) t.DriverLicenseNumber).HasColumnName("DriverLicenseNumber")
      Me.Property(Function(t) t.PermitNumber).HasColumnName("PermitNumber")
      Me.Property(Function(t) t.ApplicationDate).HasColumnName("ApplicationDate")
      Me.Property(Function(t) t.GunBoardDate).HasColumnName("GunBoardDate")
      Me.Property(Function(t) t.IssueDate).HasColumnName("IssueDate")
      Me.Property(Function(t) t.ExpirationDate).HasColumnName("ExpirationDate")
      Me.Property(Function(t) t.SuspendedDate).HasColumnName("SuspendedDate")
      Me.Property(Function(t) t.DeniedDate).HasColumnName("DeniedDate")
      Me.Property(Function(t) t.Duplicate).HasColumnName("Duplicate")
      Me.Property(Function(t) t.Renewal).HasColumnName("Renewal")
      Me.Property(Function(t) t.ResidentAddress).HasColumnName("ResidentAddress")
      Me.Property(Function(t) t.ResidentCity).HasColumnName("ResidentCity")
      Me.Property(Function(t) t.ResidentZip).HasColumnName("ResidentZip")
      Me.Property(Function(t) t.Race).HasColumnName("Race")
      Me.Property(Function(t) t.Sex).HasColumnName("Sex")
      Me.Property(Function(t) t.Height).HasColumnName("Height")
      Me.Property(Function(t) t.Weight).HasColumnName("Weight")
      Me.Property(Function(t) t.EyeColor).HasColumnName("EyeColor")
      Me.Property(Function(t) t.HairColor).HasColumnName("HairColor")
      Me.Property(Function(t) t.DocID).HasColumnName("DocID")
      Me.Property(Function(t) t.PistolFreeZone).HasColumnName("PistolFreeZone")
    End Sub
#End Region

  End Class
End Namespace
