' Maps AccountGroupEntity onto the AccountGroups table, with an identity integer key and three
' required columns. Their SQL types and lengths are stated explicitly instead of being left to
' convention.
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes

Namespace Data.Mapping
    <ExcludeFromCodeCoverageAttribute()>
    Public Class AccountGroupEntityMap
        Inherits EntityTypeConfiguration(Of AccountGroupEntity)

        Public Sub New()

            ' Properties
            ToTable("AccountGroups")
            ' Id is the key and is marked Identity below, so an insert leaves its value to the
            ' database and Entity Framework reads the generated number back after saving.
            HasKey(Function(x) x.Id)

            ' Columns

            [Property](Function(x) x.Id) _
               .HasColumnName("ID") _
               .IsRequired() _
               .HasColumnType("int") _
               .HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)

            ' Both text columns are required non-Unicode varchar. ReportName holds at most 10
            ' characters and Description 50, so a longer value fails validation on save.
            [Property](Function(x) x.ReportName) _
               .HasColumnName("ReportName") _
               .IsRequired() _
               .IsUnicode(False) _
               .HasColumnType("varchar") _
               .HasMaxLength(10)

            [Property](Function(x) x.Description) _
               .HasColumnName("Description") _
               .IsRequired() _
               .IsUnicode(False) _
               .HasColumnType("varchar") _
               .HasMaxLength(50)

            [Property](Function(x) x.Sort) _
               .HasColumnName("Sort") _
               .IsRequired() _
               .HasColumnType("int")


        End Sub
    End Class
End Namespace
