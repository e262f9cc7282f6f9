' Maps AccountEntity onto the Accounts table for Entity Framework, with an integer key, length
' limits on the two text fields and an explicit column name for each mapped property.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class AccountEntityMap
        Inherits EntityTypeConfiguration(Of AccountEntity)

        <System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
        Public Sub New()
            'Primary Key
            HasKey(Of Integer)(Function(t) t.AccountId)

            'Properties
            [Property](Function(t) t.Name) _
                    .HasMaxLength(30)

            ' Name and AccountNumber are configured again further down. Each Property call on the
            ' same member returns that member's configuration, so the length limits and the column
            ' names combine rather than replace each other.
            [Property](Function(t) t.AccountNumber) _
                    .HasMaxLength(25)

            'Table & column mappings
            ToTable("Accounts")
            ' The key column is AccountID while the property is AccountId. No generated option is
            ' set here, so whether the key is store-generated is left to the model builder's
            ' conventions.
            [Property](Of Integer)(Function(t) t.AccountId).HasColumnName("AccountID")
            [Property](Function(t) t.Name).HasColumnName("Name")
            [Property](Function(t) t.AccountNumber).HasColumnName("AccountNumber")
            [Property](Of Boolean)(Function(t) t.Active).HasColumnName("Active")
            [Property](Of Integer)(Function(t) t.SortOrder).HasColumnName("SortOrder")
            [Property](Of Integer)(Function(t) t.AccountType).HasColumnName("AccountType")
            [Property](Of Integer)(Function(t) t.GroupId).HasColumnName("GroupId")

        End Sub
    End Class
End Namespace
