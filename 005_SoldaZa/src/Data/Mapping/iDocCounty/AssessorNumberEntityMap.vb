' Maps assessor numbers to the AssessorNumbers table. Each row has an identity key, an optional
' document id and an optional number of up to 20 characters.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration

Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities.iDocCounty

Namespace Data.Mapping.iDocCounty
    Public Class AssessorNumberEntityMap
        Inherits EntityTypeConfiguration(Of AssessorNumberEntity)

        Sub New()

            ' Table & Column Mappings
            Me.ToTable("AssessorNumbers")

            ' Primary Key
            Me.HasKey(Function(x) x.AssessorId)

            ' Properties
            Me.Property(Function(x) x.AssessorId).HasColumnName("AssessorID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' The property is named DocumentId but the column is "DocID". This map declares no
            ' relationship for it.
            Me.Property(Function(x) x.DocumentId).HasColumnName("DocID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.AssessorNumber).HasColumnName("AssessorNumber").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)

        End Sub

    End Class

End Namespace
