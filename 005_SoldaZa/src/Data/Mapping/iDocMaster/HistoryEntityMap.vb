' Maps history records to the History table with an identity Id key. All other columns are
' nullable ints or a nullable datetime.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
    Public Class HistoryEntityMap
        Inherits System.Data.Entity.ModelConfiguration.EntityTypeConfiguration(Of DocuProCommon.Entities.iDocMaster.HistoryEntity)
#Region "Constructors"
        Public Sub New()
            ToTable("History")

            HasKey(Function(x As DocuProCommon.Entities.iDocMaster.HistoryEntity) x.Id)

            [Property](Function(x As HistoryEntity) x.Id).HasColumnName("ID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            [Property](Function(x As HistoryEntity) x.UserId).HasColumnName("UserID").IsOptional.HasColumnType("int")
            [Property](Function(x As HistoryEntity) x.DateTime).HasColumnName("DateTime").IsOptional.HasColumnType("datetime")
            ' Type and ItemID are stored as plain ints, with no meaning or relationship declared
            ' in this map.
            [Property](Function(x As HistoryEntity) x.Type).HasColumnName("Type").IsOptional.HasColumnType("int")
            [Property](Function(x As HistoryEntity) x.ItemId).HasColumnName("ItemID").IsOptional.HasColumnType("int")
            ' CountyID is nullable, so a history row need not reference any county.
            [Property](Function(x As HistoryEntity) x.CountyId).HasColumnName("CountyID").IsOptional.HasColumnType("int")
        End Sub
#End Region
    End Class
End Namespace
