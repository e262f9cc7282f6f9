' Entity Framework configuration that maps EPackageDocumentEntity to the ePackageDocuments table,
' keyed by EPackageDocumentID. Each row holds an ePackage ID, a document ID and a DocumentSequence
' value.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping
Public Class EPackageDocumentEntityMap
    Inherits EntityTypeConfiguration(Of EPackageDocumentEntity)

    <ExcludeFromCodeCoverage>
    Public Sub New()

        ' Primary Key
        HasKey(Function(t) t.EPackageDocumentID)

        ' Table & Column Mappings
        ToTable("ePackageDocuments")
        Me.Property(Function(t) t.EPackageDocumentID).HasColumnName("ePackageDocumentID")
        Me.Property(Function(t) t.EPackageID).HasColumnName("ePackageID")
        ' DocumentID is stored in the DocID column, the same column name the DocumentCheckout
        ' mapping uses.
        Me.Property(Function(t) t.DocumentID).HasColumnName("DocID")
        Me.Property(Function(t) t.DocumentSequence).HasColumnName("DocumentSequence")

    End Sub
End Class
End Namespace
