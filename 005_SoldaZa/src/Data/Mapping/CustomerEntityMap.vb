' Maps CustomerEntity to the Customers table. It caps string lengths, maps each property to its
' column with several renamed (AddressLine1 to Address1, IsActive to Active), forces SelectionName
' into a required non-Unicode varchar column, and wires two optional references, a default return
' method and a default source, through ID properties that double as foreign keys.
Imports DocuProCommon
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping

    Public Class CustomerEntityMap
        Inherits EntityTypeConfiguration(Of CustomerEntity)
        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.CustomerId)

            ' Properties
            Me.Property(Function(t) t.Name).
                HasMaxLength(50)

            Me.Property(Function(t) t.AddressLine1).
                HasMaxLength(50)

            Me.Property(Function(t) t.AddressLine2).
                HasMaxLength(50)

            Me.Property(Function(t) t.City).
                HasMaxLength(50)

            ' State is limited to two characters.
            Me.Property(Function(t) t.State).
                HasMaxLength(2)

            Me.Property(Function(t) t.Zip).
                HasMaxLength(10)

            Me.Property(Function(t) t.Phone).
                HasMaxLength(50)

            Me.Property(Function(t) t.Fax).
                HasMaxLength(50)

            Me.Property(Function(t) t.EMail).
                HasMaxLength(100)

            ' ExternalId is capped at 20 characters and is mapped below to the column ExternalID.
            Me.Property(Function(t) t.ExternalId).
                HasMaxLength(20)

            Me.Property(Function(t) t.Contact).
                HasMaxLength(50)

            ' Password is stored in a column capped at 32 characters.
            Me.Property(Function(t) t.Password).
                HasMaxLength(32)

            Me.Property(Function(t) t.SelectionName).
                HasMaxLength(100)

            ' Table & Column Mappings

            Me.ToTable("Customers")
            Me.Property(Function(t) t.CustomerId).HasColumnName("CustomerID")
            Me.Property(Function(t) t.Name).HasColumnName("Name")
            ' The column names Address1 and Address2 differ from the property names, so renaming a
            ' property means updating these lines rather than relying on convention.
            Me.Property(Function(t) t.AddressLine1).HasColumnName("Address1")
            Me.Property(Function(t) t.AddressLine2).HasColumnName("Address2")
            Me.Property(Function(t) t.City).HasColumnName("City")
            Me.Property(Function(t) t.State).HasColumnName("State")
            Me.Property(Function(t) t.Zip).HasColumnName("Zip")
            Me.Property(Function(t) t.Phone).HasColumnName("Phone")
            Me.Property(Function(t) t.Fax).HasColumnName("Fax")
            Me.Property(Function(t) t.EMail).HasColumnName("EMail")
            Me.Property(Function(t) t.Credit).HasColumnName("Credit")
            Me.Property(Function(t) t.Debit).HasColumnName("Debit")
            Me.Property(Function(t) t.Limit).HasColumnName("Limit")
            ' IsActive is stored in the column Active.
            Me.Property(Function(t) t.IsActive).HasColumnName("Active")
            Me.Property(Function(t) t.AccountType).HasColumnName("AccountType")
            Me.Property(Function(t) t.PrintReturnLabels).HasColumnName("PrintReturnLabels")
            Me.Property(Function(t) t.ExternalId).HasColumnName("ExternalID")
            Me.Property(Function(t) t.Contact).HasColumnName("Contact")
            Me.Property(Function(t) t.Notes).HasColumnName("Notes")
            Me.Property(Function(t) t.EmailReceipts).HasColumnName("EmailReceipts")
            ' SourceTypeID and ReturnMethodID are plain columns here and are also the foreign keys
            ' of the two optional relationships configured at the end of the constructor.
            Me.Property(Function(t) t.SourceTypeID).HasColumnName("SourceTypeID")
            Me.Property(Function(t) t.ReturnMethodID).HasColumnName("ReturnMethodID")
            ' SelectionName, configured next, is both capped at 100 characters above and marked
            ' IsRequired, so saving a customer with a null SelectionName fails validation.
            Me.Property(Function(t) t.Password).HasColumnName("Password")
            'When this was not mapped properly we saw an error converting SelectionName to Unicode
            Me.Property(Function(t) t.SelectionName).
                HasColumnName("SelectionName").
                IsUnicode(False).
                HasColumnType("varchar").
                IsRequired

            'The customer "has" 1 return method.
            Me.HasOptional(Of ReturnMethodEntity)(Function(model) model.DefaultReturnMethod).WithMany().HasForeignKey(Function(parent) parent.ReturnMethodID)
            ' HasOptional lets a customer have no default source. WithMany() with no argument lets
            ' many customers share one source without adding a collection of customers to
            ' SourceEntity, and the return-method mapping above follows the same shape.
            Me.HasOptional(Of SourceEntity)(Function(model) model.DefaultSource).WithMany().HasForeignKey(Function(parent) parent.SourceTypeID)

        End Sub

    End Class
End Namespace
