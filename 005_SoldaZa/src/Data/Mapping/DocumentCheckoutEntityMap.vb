' Entity Framework configuration that maps DocumentCheckoutEntity to the DocumentCheckout table,
' keyed by CheckoutID. It caps the ApplicationId and Workstation lengths and maps renamed
' properties, such as DocumentID to DocID and ExpiresOn to Expires.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping
Public Class DocumentCheckoutEntityMap
    Inherits EntityTypeConfiguration(Of DocumentCheckoutEntity)

    <ExcludeFromCodeCoverage>
    Public Sub New()

        ' Primary Key
        HasKey(Function(t) t.CheckoutID)

        ' Field Properties
        Me.Property(Function(t) t.ApplicationId).HasMaxLength(36)
        ' Workstation is capped at 200 characters and ApplicationId at 36, so longer values do not
        ' fit their columns.
        Me.Property(Function(t) t.Workstation).HasMaxLength(200)

        ' Table & Column Mappings
        ToTable("DocumentCheckout")
        Me.Property(Function(t) t.CheckoutID).HasColumnName("CheckoutID")
        Me.Property(Function(t) t.DocumentID).HasColumnName("DocID")
        Me.Property(Function(t) t.UserID).HasColumnName("UserID")
        Me.Property(Function(t) t.ExpiresOn).HasColumnName("Expires")
        Me.Property(Function(t) t.CheckedIn).HasColumnName("CheckedIn")
        Me.Property(Function(t) t.ApplicationId).HasColumnName("ApplicationID")
        Me.Property(Function(t) t.Workstation).HasColumnName("Workstation")

    End Sub
End Class
End Namespace
