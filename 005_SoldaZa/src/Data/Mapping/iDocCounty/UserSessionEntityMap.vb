' Maps user sessions to the UserSessions table. Each session has an identity SessionID, a required
' UserID, an optional IP address and optional start and end times.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocCounty
Imports DocuProCommon.Enums


Namespace Data.Mapping.iDocCounty
    Public Class UserSessionEntityMap
        Inherits EntityTypeConfiguration(Of UserSessionEntity)

        Sub New()
            ' Table & Column Mappings
            Me.ToTable("UserSessions")

            ' Primary Key
            Me.HasKey(Function(x) x.SessionId)

            ' Properties
            Me.Property(Function(x) x.SessionId).HasColumnName("SessionID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' UserID is required but declared here only as an int column, with no relationship
            ' configured in this map.
            Me.Property(Function(x) x.UserId).HasColumnName("UserID").IsRequired().HasColumnType("int")
            Me.Property(Function(x) x.IpAddress).HasColumnName("IPAddress").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' Started and Ended are independently nullable datetime columns, and nothing in this
            ' mapping requires Ended to follow Started.
            Me.Property(Function(x) x.Started).HasColumnName("Started").IsOptional().HasColumnType("datetime")
            Me.Property(Function(x) x.Ended).HasColumnName("Ended").IsOptional().HasColumnType("datetime")

        End Sub


    End Class

End Namespace
