' Maps BusinessRegistrationOwnerEntity onto the BusinessRegistrationOwners table, capping owner
' name, address and phone lengths and naming each column after its property.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class BusinessRegistrationOwnerEntityMap
        Inherits EntityTypeConfiguration(Of BusinessRegistrationOwnerEntity)
        ''' <summary>
        ''' Defines the properties and relationships for BusinessRegistrationOwner entity.
        ''' </summary>
        <CodeAnalysis.ExcludeFromCodeCoverage>
		Public Sub New()
			' Primary Key
			Me.HasKey(Function(t) t.BusinessRegistrationOwnerID)

			' Properties
			Me.Property(Function(t) t.OwnerFirstName).HasMaxLength(50)
			Me.Property(Function(t) t.OwnerLastName).HasMaxLength(50)
			Me.Property(Function(t) t.OwnerAddress).HasMaxLength(150)
			Me.Property(Function(t) t.OwnerCity).HasMaxLength(50)
			Me.Property(Function(t) t.OwnerState).HasMaxLength(50)
			Me.Property(Function(t) t.OwnerZip).HasMaxLength(10)
			' OwnerPhone shares the 14-character cap used for Phone and Fax in
			' BusinessRegistrationEntityMap.
			Me.Property(Function(t) t.OwnerPhone).HasMaxLength(14)

			' Table & Column Mappings
			Me.ToTable("BusinessRegistrationOwners")
			Me.Property(Function(t) t.BusinessRegistrationOwnerID).HasColumnName("BusinessRegistrationOwnerID")
			' BusinessRegistrationID is mapped as a plain column; this map declares no
			' relationship to BusinessRegistrationEntity.
			Me.Property(Function(t) t.BusinessRegistrationID).HasColumnName("BusinessRegistrationID")
			Me.Property(Function(t) t.OwnerFirstName).HasColumnName("OwnerFirstName")
			Me.Property(Function(t) t.OwnerLastName).HasColumnName("OwnerLastName")
			Me.Property(Function(t) t.OwnerAddress).HasColumnName("OwnerAddress")
			Me.Property(Function(t) t.OwnerCity).HasColumnName("OwnerCity")
			Me.Property(Function(t) t.OwnerState).HasColumnName("OwnerState")
			Me.Property(Function(t) t.OwnerZip).HasColumnName("OwnerZip")
			Me.Property(Function(t) t.OwnerPhone).HasColumnName("OwnerPhone")
			' Sort is stored as-is; nothing in this map orders owners by it, so ordering is left
			' to queries.
			Me.Property(Function(t) t.Sort).HasColumnName("Sort")
		End Sub
	End Class
End Namespace
