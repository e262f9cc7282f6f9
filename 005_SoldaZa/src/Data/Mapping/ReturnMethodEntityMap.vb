' Entity Framework configuration that maps ReturnMethodEntity to the ReturnMethods table. It sets
' an int identity key, a required non-Unicode name of up to 50 characters, and two required bit
' flags for printing return labels on batches and on receipts.
Imports DocuProCommon
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes
Imports System.ComponentModel.DataAnnotations
Imports System.Data.Entity.ModelConfiguration

Namespace Data.Mapping
Public Class ReturnMethodEntityMap
    Inherits EntityTypeConfiguration(Of ReturnMethodEntity)

    ''' <summary>
    ''' Initializes a new instance of the <see cref="ReturnMethodEntityMap"/> class.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Property)>
    Public Sub New()
        'Table
        ToTable("ReturnMethods")
        'Primary Key
        Me.HasKey(Function(x) x.ReturnMethodID)

        'Properties
        Me.Property(Function(x) x.ReturnMethodID).HasColumnName("ReturnMethodID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(Schema.DatabaseGeneratedOption.Identity) ' PK
        ' IsUnicode(False) with varchar stores the name as single-byte text, so characters outside
        ' the column's code page are not kept.
        Me.Property(Function(x) x.ReturnMethodName).HasColumnName("ReturnMethodName").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        Me.Property(Function(x) x.PrintBatchReturnLabel).HasColumnName("PrintBatchReturnLabel").IsRequired().HasColumnType("bit")
        Me.Property(Function(x) x.PrintReceiptReturnLabel).HasColumnName("PrintReceiptReturnLabel").IsRequired().HasColumnType("bit")
    End Sub
End Class

End Namespace
