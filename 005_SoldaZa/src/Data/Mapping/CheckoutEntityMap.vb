' Maps CheckoutEntity onto the Checkouts table, keyed by CheckoutID, with Workstation capped at
' 200 characters and ApplicationId at 36.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class CheckoutEntityMap
        Inherits EntityTypeConfiguration(Of CheckoutEntity)
        ''' <summary>
        ''' Defines the properties and relationships for CheckoutEntity entity.
        ''' </summary>
        <CodeAnalysis.ExcludeFromCodeCoverage>
		Public Sub New()
			' Primary Key
			Me.HasKey(Function(t) t.CheckoutID)

			' Properties
			Me.Property(Function(t) t.Workstation).HasMaxLength(200)
			' Workstation here allows 200 characters, wider than the 50 allowed in
			' CashDrawerEntityMap, so a value copied from here to a cash drawer can fail
			' validation there.
			Me.Property(Function(t) t.ApplicationId).HasMaxLength(36)

			' Table & Column Mappings
			Me.ToTable("Checkouts")
			Me.Property(Function(t) t.CheckoutID).HasColumnName("CheckoutID")
			' ItemID and ItemType are separate columns with no relationship configured, so this
			' map ties a checkout to no particular entity type.
			Me.Property(Function(t) t.ItemID).HasColumnName("ItemID")
			Me.Property(Function(t) t.ItemType).HasColumnName("ItemType")
			Me.Property(Function(t) t.UserId).HasColumnName("UserId")
			Me.Property(Function(t) t.Workstation).HasColumnName("Workstation")
			Me.Property(Function(t) t.Expiration).HasColumnName("Expiration")
			Me.Property(Function(t) t.CheckedOut).HasColumnName("CheckedOut")
			Me.Property(Function(t) t.ApplicationId).HasColumnName("ApplicationId")
		End Sub
	End Class
End Namespace
