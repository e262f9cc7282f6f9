' Maps activity rows to the Activities table. The key is an identity ActivityID. Each activity
' belongs to a session through a required SessionID and has a required int type.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocCounty
Imports DocuProCommon.Enums



Namespace Data.Mapping.iDocCounty
    Public Class ActivityEntityMap
        Inherits EntityTypeConfiguration(Of ActivityEntity)

        Sub New()
            ' Table & Column Mappings
            Me.ToTable("Activities")

            ' Primary Key
            Me.HasKey(Function(x) x.ActivityId)

            ' Properties
            Me.Property(Function(x) x.ActivityId).HasColumnName("ActivityID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' SessionID is an ordinary int column; no navigation or foreign key to UserSessions is
            ' configured in this map.
            Me.Property(Function(x) x.SessionId).HasColumnName("SessionID").IsRequired().HasColumnType("int")
            Me.Property(Function(x) x.Type).HasColumnName("Type").IsRequired().HasColumnType("int")
            ' SQL Server's datetime type starts in 1753, so saving a non-null DateTime.MinValue
            ' here fails; leaving it null is allowed.
            Me.Property(Function(x) x.PrintedOn).HasColumnName("PrintedOn").IsOptional().HasColumnType("datetime")
            Me.Property(Function(x) x.DocNumber).HasColumnName("DocNumber").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)

        End Sub

    End Class


End Namespace
