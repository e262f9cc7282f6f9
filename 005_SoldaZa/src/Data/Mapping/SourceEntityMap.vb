' Entity Framework configuration that maps SourceEntity to the Sources table. It sets an int
' identity key, a required non-Unicode name of up to 50 characters and an optional default return
' type ID.
Imports DocuProCommon
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes
Imports System.ComponentModel.DataAnnotations
Imports System.Data.Entity.ModelConfiguration

Namespace Data.Mapping
Public Class SourceEntityMap
    Inherits EntityTypeConfiguration(Of SourceEntity)

    ''' <summary>
    ''' Initializes a new instance of the <see cref="SourceEntityMap"/> class.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Property)>
    Public Sub New()
        'Table
        ToTable("Sources")
        'Primary Key
        Me.HasKey(Function(x) x.SourceID)

        'Properties
        Me.Property(Function(x) x.SourceID).HasColumnName("SourceID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(Schema.DatabaseGeneratedOption.Identity) ' PK
        Me.Property(Function(x) x.SourceName).HasColumnName("SourceName").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        ' IsOptional makes DefaultReturnTypeID a nullable int column, so a source may have no
        ' default; no relationship for this column is configured here.
        Me.Property(Function(x) x.DefaultReturnTypeID).HasColumnName("DefaultReturnTypeID").IsOptional().HasColumnType("int")
    End Sub
End Class

End Namespace
