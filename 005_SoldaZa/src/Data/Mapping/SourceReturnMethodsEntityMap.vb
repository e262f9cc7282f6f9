' Entity Framework configuration that maps SourceReturnMethodsEntity to the SourceReturnMethods
' table. Each row pairs a source ID with a return method ID, and that pair is the key.
Imports DocuProCommon
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes
Imports System.Data.Entity.ModelConfiguration

Namespace Data.Mapping
Public Class SourceReturnMethodsEntityMap
    Inherits EntityTypeConfiguration(Of SourceReturnMethodsEntity)

    ''' <summary>
    ''' Initializes a new instance of the <see cref="SourceReturnMethodsEntityMap"/> class.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Property)>
    Public Sub New()
        'Primary Key
        Me.HasKey(Function(t) New With {t.SourceID, t.ReturnMethodID})

        'Table
        ToTable("SourceReturnMethods")

        'Properties
        Me.Property(Function(x) x.SourceID).HasColumnName("SourceID").IsRequired().HasColumnType("int") ' PK
        ' Both key parts are required ints that the caller supplies, and each SourceID and
        ' ReturnMethodID pair can appear only once.
        Me.Property(Function(x) x.ReturnMethodID).HasColumnName("ReturnMethodID").IsRequired().HasColumnType("int") ' PK
    End Sub
End Class

End Namespace
