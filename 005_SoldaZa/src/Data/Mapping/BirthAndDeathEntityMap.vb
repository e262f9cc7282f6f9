' Configures how Entity Framework maps BirthAndDeathEntity to the BirthAndDeath table. It sets the
' primary key, maximum string lengths, column names, required flags and a required link to
' MaritalStatusEntity. The constructor sets the key first, then the length caps, then table and
' column names, then the relationship. Repeated Property calls on the same member reach the same
' property configuration, so a length set in the first block and a column name set later apply
' together.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class BirthAndDeathEntityMap
        Inherits EntityTypeConfiguration(Of BirthAndDeathEntity)
        ''' <summary>
        ''' Defines the properties and relationships for BirthAndDeathEntity entity.
        ''' </summary>
        <CodeAnalysis.ExcludeFromCodeCoverage>
		Public Sub New()
			' Primary Key
			Me.HasKey(Function(t) t.BirthDeathID)

			' Properties
			Me.Property(Function(t) t.Mother).HasMaxLength(100)
			Me.Property(Function(t) t.Father).HasMaxLength(100)
			' Length caps take effect when changes are saved, where Entity Framework validation
			' rejects a longer string, and when a schema is generated; Gender, for example,
			' accepts at most 7 characters.
			Me.Property(Function(t) t.Gender).HasMaxLength(7)
			Me.Property(Function(t) t.SSN).HasMaxLength(50)
			Me.Property(Function(t) t.CityBirth).HasMaxLength(50)
			Me.Property(Function(t) t.CountyBirth).HasMaxLength(50)
			Me.Property(Function(t) t.RecordType).HasMaxLength(10)
			Me.Property(Function(t) t.FirstName).HasMaxLength(50)
			Me.Property(Function(t) t.MiddleName).HasMaxLength(50)
			Me.Property(Function(t) t.LastName).HasMaxLength(50)
			Me.Property(Function(t) t.PlaceOfDeath).HasMaxLength(250)
			Me.Property(Function(t) t.Cemetery).HasMaxLength(100)
			Me.Property(Function(t) t.Plot).HasMaxLength(20)
			Me.Property(Function(t) t.Informant).HasMaxLength(125)
			Me.Property(Function(t) t.Suffix).HasMaxLength(25)
			Me.Property(Function(t) t.MaritalStatusID)
			Me.Property(Function(t) t.SurvivingSpouseName).HasMaxLength(100)

			' Table & Column Mappings
			Me.ToTable("BirthAndDeath")
			Me.Property(Function(t) t.BirthDeathID).HasColumnName("BirthDeathID")
			' Only a few property names differ from their columns: DocumentID maps to DocID and
			' SSN maps to Ssn, while the rest repeat the property name.
			Me.Property(Function(t) t.DocumentID).HasColumnName("DocID")
			Me.Property(Function(t) t.Mother).HasColumnName("Mother")
			Me.Property(Function(t) t.Father).HasColumnName("Father")
			Me.Property(Function(t) t.Gender).HasColumnName("Gender")
			Me.Property(Function(t) t.SSN).HasColumnName("Ssn")
			Me.Property(Function(t) t.BirthDate).HasColumnName("BirthDate")
			Me.Property(Function(t) t.DeathDate).HasColumnName("DeathDate")
			Me.Property(Function(t) t.CityBirth).HasColumnName("CityBirth")
			Me.Property(Function(t) t.CountyBirth).HasColumnName("CountyBirth")
			Me.Property(Function(t) t.RecordType).HasColumnName("RecordType")
			Me.Property(Function(t) t.FirstName).HasColumnName("FirstName")
			Me.Property(Function(t) t.MiddleName).HasColumnName("MiddleName")
			Me.Property(Function(t) t.LastName).HasColumnName("LastName")
			Me.Property(Function(t) t.PlaceOfDeath).HasColumnName("PlaceOfDeath")
			Me.Property(Function(t) t.Cemetery).HasColumnName("Cemetery")
			Me.Property(Function(t) t.Plot).HasColumnName("Plot")
			Me.Property(Function(t) t.Informant).HasColumnName("Informant")
			Me.Property(Function(t) t.Suffix).HasColumnName("Suffix")
			' MaritalStatusID must be non-null because the relationship below makes
			' MaritalStatusEntity required and uses this field as its foreign key; WithMany()
			' means the status side keeps no collection pointing back to these records.
			Me.Property(Function(t) t.MaritalStatusID).HasColumnName("MaritalStatusID").IsRequired()
			' IsUnicode(False) stores the spouse name as a non-Unicode string column, which is
			' varchar on SQL Server. IsRequired makes a null value fail validation on save, and
			' the 100-character cap set above still applies.
			Me.Property(Function(t) t.SurvivingSpouseName).HasColumnName("SurvivingSpouseName").IsUnicode(False).IsRequired()

			' Relationships
			Me.HasRequired(Function(model) model.MaritalStatusEntity).WithMany().HasForeignKey(Function(parent) parent.MaritalStatusID)
		End Sub
	End Class
End Namespace
