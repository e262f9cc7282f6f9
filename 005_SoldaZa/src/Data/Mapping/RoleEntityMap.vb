' Entity Framework configuration that maps RoleEntity to the Roles table. The int identity key
' RoleId is stored as RoleID, and the name and description columns are optional and non-Unicode.
Imports DocuProCommon
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes
Imports System.ComponentModel.DataAnnotations
Imports System.Data.Entity.ModelConfiguration

Namespace Data.Mapping
Public Class RoleEntityMap
    Inherits EntityTypeConfiguration(Of RoleEntity)

    ''' <summary>
    ''' Initializes a new instance of the <see cref="RoleEntityMap"/> class.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Property)>
    Public Sub New()
        'Table
        ToTable("Roles")
        'Primary Key
        Me.HasKey(Function(x) x.RoleId)

        'Properties
        Me.Property(Function(x) x.RoleId).HasColumnName("RoleID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(Schema.DatabaseGeneratedOption.Identity) ' PK
        ' Unlike the names in the ReturnMethods and Sources mappings, RoleName is optional, so the
        ' column allows null; it holds up to 20 characters.
        Me.Property(Function(x) x.RoleName).HasColumnName("RoleName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
        ' Description allows null and holds up to 125 characters.
        Me.Property(Function(x) x.Description).HasColumnName("Description").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(125)
    End Sub
End Class

End Namespace
