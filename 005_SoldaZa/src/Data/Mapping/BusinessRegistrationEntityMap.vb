' Maps BusinessRegistrationEntity onto the BusinessRegistrations table. It caps the lengths of the
' name, address, phone and mailing fields and marks the key as database-generated. The constructor
' calls HasKey and ToTable without Me, which still targets this same configuration. The
' DataAnnotations.Schema import supplies the DatabaseGeneratedOption enum used for the key.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Data.Mapping
    Public Class BusinessRegistrationEntityMap
        Inherits EntityTypeConfiguration(Of BusinessRegistrationEntity)
        ''' <summary>
        ''' Defines the properties and relationships for BusinessRegistration entity.
        ''' </summary>
        <CodeAnalysis.ExcludeFromCodeCoverage>
        Public Sub New()
            ' Primary Key
            HasKey(Function(t) t.BusinessRegistrationID)

            ' Properties
            Me.Property(Function(t) t.BusinessType).HasMaxLength(50)
            Me.Property(Function(t) t.BusinessName).HasMaxLength(75)
            Me.Property(Function(t) t.BusinessAddress).HasMaxLength(150)
            Me.Property(Function(t) t.BusinessCity).HasMaxLength(50)
            Me.Property(Function(t) t.BusinessState).HasMaxLength(50)
            Me.Property(Function(t) t.BusinessZip).HasMaxLength(10)
            ' Phone and Fax are limited to 14 characters and the zip fields to 10; a longer value
            ' fails Entity Framework validation when changes are saved.
            Me.Property(Function(t) t.Phone).HasMaxLength(14)
            Me.Property(Function(t) t.Fax).HasMaxLength(14)
            Me.Property(Function(t) t.MailAddress).HasMaxLength(150)
            Me.Property(Function(t) t.MailCity).HasMaxLength(50)
            Me.Property(Function(t) t.MailState).HasMaxLength(50)
            Me.Property(Function(t) t.MailZip).HasMaxLength(10)

            ' Table & Column Mappings
            ToTable("BusinessRegistrations")
            ' Identity means the database assigns the key on insert and Entity Framework reads it
            ' back after SaveChanges, so a key value set on a new entity before insert is not
            ' written.
            Me.Property(Function(t) t.BusinessRegistrationID).HasColumnName("BusinessRegistrationID").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' DocumentID is stored in the DocID column; every other property uses a column of its
            ' own name.
            Me.Property(Function(t) t.DocumentID).HasColumnName("DocID")
            Me.Property(Function(t) t.BusinessType).HasColumnName("BusinessType")
            Me.Property(Function(t) t.BusinessName).HasColumnName("BusinessName")
            Me.Property(Function(t) t.BusinessAddress).HasColumnName("BusinessAddress")
            Me.Property(Function(t) t.BusinessCity).HasColumnName("BusinessCity")
            Me.Property(Function(t) t.BusinessState).HasColumnName("BusinessState")
            Me.Property(Function(t) t.BusinessZip).HasColumnName("BusinessZip")
            Me.Property(Function(t) t.Phone).HasColumnName("Phone")
            Me.Property(Function(t) t.Fax).HasColumnName("Fax")
            Me.Property(Function(t) t.MailAddress).HasColumnName("MailAddress")
            Me.Property(Function(t) t.MailCity).HasColumnName("MailCity")
            Me.Property(Function(t) t.MailState).HasColumnName("MailState")
            Me.Property(Function(t) t.MailZip).HasColumnName("MailZip")
            ' The two dates get no length or required facets, so whether they are required follows
            ' Entity Framework's conventions for the property types.
            Me.Property(Function(t) t.ExpirationDate).HasColumnName("ExpirationDate")
            Me.Property(Function(t) t.DissolutionDate).HasColumnName("DissolutionDate")
        End Sub
    End Class
End Namespace
