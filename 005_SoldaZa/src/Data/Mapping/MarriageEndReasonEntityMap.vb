' Maps marriage end reason entities to the MarriageEndReasons table. ReasonID is the key, Reason
' is limited to 50 characters, and each property gets a column of the same name.
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration

Namespace Data.Mapping
    Public Class MarriageEndReasonEntityMap
        Inherits EntityTypeConfiguration(Of MarriageEndReasonEntity)

        <System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage()>
        Public Sub New()
            ' Primary Key
            Me.HasKey(Function(t) t.ReasonID)

            ' Properties
            Me.Property(Function(t) t.Reason).HasMaxLength(50)

            ' Table & Column Mappings
            Me.ToTable("MarriageEndReasons")
            ' Active and ExportValue get column names only, with no length or required rule set
            ' here.
            Me.Property(Function(t) t.ReasonID).HasColumnName("ReasonID")
            Me.Property(Function(t) t.Reason).HasColumnName("Reason")
            Me.Property(Function(t) t.Active).HasColumnName("Active")
            Me.Property(Function(t) t.ExportValue).HasColumnName("ExportValue")
        End Sub
    End Class

End Namespace
