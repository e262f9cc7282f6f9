' Configures how Entity Framework stores TorrensCertificateEntity: which property is the key, the
' length, nullability and encoding limits of several properties, and the table and column each
' property maps to. All of the work happens in the constructor through the fluent calls inherited
' from EntityTypeConfiguration. The rules take effect only once an instance is added to a
' DbModelBuilder's configurations while the model is built.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping

    ''' <summary>
    ''' Entity Configuration mapping for the <see cref="TorrensCertificateEntity"/> model
    ''' </summary>
    Public Class TorrensCertificateEntityMap
        Inherits EntityTypeConfiguration(Of TorrensCertificateEntity)

        ''' <summary>
        ''' Each Property call returns the same configuration object for that property, so the
        ''' limits set first and the column names set further down add up rather than replace one
        ''' another.
        ''' </summary>
        <ExcludeFromCodeCoverage>
        Public Sub New()
            ' Primary Key
            Me.HasKey(Function(t) t.CertificateID)

            ' Properties
            Me.Property(Function(t) t.CertificateNumber).HasMaxLength(50)
            ' CreatedByUser is the only property here marked required and non-Unicode. Saving an
            ' entity whose value is Nothing fails validation, and the column is single-byte
            ' (varchar rather than nvarchar on SQL Server), capped at 50 characters.
            Me.Property(Function(t) t.CreatedByUser).IsRequired().HasMaxLength(50).IsUnicode(False)
            ' Length caps are checked by validation when the context saves, so an Owner of 451
            ' characters raises a validation error before any SQL is sent. Properties not listed
            ' here, such as Legal and Notes, keep whatever the conventions give them.
            Me.Property(Function(t) t.Owner).HasMaxLength(450)
            Me.Property(Function(t) t.OwnerAddress).HasMaxLength(150)
            Me.Property(Function(t) t.OwnerCity).HasMaxLength(50)
            Me.Property(Function(t) t.OwnerCounty).HasMaxLength(50)
            Me.Property(Function(t) t.OwnerType).HasMaxLength(50)
            Me.Property(Function(t) t.OwnerZip).HasMaxLength(30)
            Me.Property(Function(t) t.FileNumber).HasMaxLength(20)
            Me.Property(Function(t) t.Volume).HasMaxLength(20)
            Me.Property(Function(t) t.Page).HasMaxLength(20)
            Me.Property(Function(t) t.TypeReferenceNumber).HasMaxLength(150)

            ' Table and Column Mappings
            Me.ToTable("TorrensCertificates")
            ' Columns named after their own property restate the convention, but they pin the name
            ' so that renaming a property on the entity does not silently rename its column.
            Me.Property(Function(t) t.CertificateID).HasColumnName("CertificateID")
            Me.Property(Function(t) t.CreatedByUser).HasColumnName("CreatedByUser")
            ' DeedDocumentID is the only property stored under a different name, DeedDocID, so
            ' renaming either side means updating this line.
            Me.Property(Function(t) t.DeedDocumentID).HasColumnName("DeedDocID")
            Me.Property(Function(t) t.CertificateNumber).HasColumnName("CertificateNumber")
            Me.Property(Function(t) t.CertificateDate).HasColumnName("CertificateDate")
            Me.Property(Function(t) t.CertificateType).HasColumnName("CertificateType")
            Me.Property(Function(t) t.Owner).HasColumnName("Owner")
            Me.Property(Function(t) t.OwnerAddress).HasColumnName("OwnerAddress")
            Me.Property(Function(t) t.OwnerCity).HasColumnName("OwnerCity")
            Me.Property(Function(t) t.OwnerCounty).HasColumnName("OwnerCounty")
            Me.Property(Function(t) t.OwnerState).HasColumnName("OwnerState")
            Me.Property(Function(t) t.OwnerType).HasColumnName("OwnerType")
            Me.Property(Function(t) t.ConsiderationType).HasColumnName("ConsiderationType")
            Me.Property(Function(t) t.Consideration).HasColumnName("Consideration")
            Me.Property(Function(t) t.Legal).HasColumnName("Legal")
            Me.Property(Function(t) t.Status).HasColumnName("Status")
            Me.Property(Function(t) t.CancelledDate).HasColumnName("CancelledDate")
            Me.Property(Function(t) t.CancelledByUser).HasColumnName("CancelledByUser")
            Me.Property(Function(t) t.OwnerZip).HasColumnName("OwnerZip")
            Me.Property(Function(t) t.RecordedDocID).HasColumnName("RecordedDocID")
            Me.Property(Function(t) t.FileNumber).HasColumnName("FileNumber")
            Me.Property(Function(t) t.Volume).HasColumnName("Volume")
            Me.Property(Function(t) t.Page).HasColumnName("Page")
            Me.Property(Function(t) t.Notes).HasColumnName("Notes")
            Me.Property(Function(t) t.TypeReferenceNumber).HasColumnName("TypeReferenceNumber")
            Me.Property(Function(t) t.AutoUpdateDocument).HasColumnName("AutoUpdateDocument")
            Me.Property(Function(t) t.LastModDateTime).HasColumnName("LastModDateTime")
        End Sub

    End Class

End Namespace
