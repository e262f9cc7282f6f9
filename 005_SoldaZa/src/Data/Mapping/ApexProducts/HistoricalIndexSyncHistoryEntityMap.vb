' Maps HistoricalIndexSyncHistoryEntity onto the HistoricalIndexSyncHistory table. Each row
' carries a customer ID, counts of records and images added, updated and deleted, an error count,
' start and end times, and two bit flags. Every column has an explicit SQL type, and all except
' EndTime and GeneralErrorMessage are marked required.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.ApexProducts
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Data.Mapping.ApexProducts

    Public Class HistoricalIndexSyncHistoryEntityMap
        Inherits EntityTypeConfiguration(Of HistoricalIndexSyncHistoryEntity)

#Region "Constructors"

        Public Sub New()

            ' Properties
            ToTable("HistoricalIndexSyncHistory")
            ' The key is an identity column, so new history rows get their ID from the database
            ' and Entity Framework reads it back after the insert.
            HasKey(Function(x) x.HistoricalIndexSyncHistoryID)

            ' Columns
            [Property](Function(x) x.HistoricalIndexSyncHistoryID) _
               .HasColumnName("HistoricalIndexSyncHistoryID") _
               .IsRequired _
               .HasColumnType("int") _
               .HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)

            ' CustomerID is a plain required integer. No navigation or foreign key is declared for
            ' it here, so Entity Framework does not link it to the Customers map.
            [Property](Function(x) x.CustomerID) _
                .HasColumnName("CustomerID") _
                .IsRequired _
                .HasColumnType("int")

            ' The six record and image counters and Errors are all required int columns, so a row
            ' cannot be saved with any of them null.
            [Property](Function(x) x.RecordsAdded) _
                .HasColumnName("RecordsAdded") _
                .IsRequired _
                .HasColumnType("int")

            [Property](Function(x) x.RecordsUpdated) _
                .HasColumnName("RecordsUpdated") _
                .IsRequired _
                .HasColumnType("int")

            [Property](Function(x) x.RecordsDeleted) _
                .HasColumnName("RecordsDeleted") _
                .IsRequired _
                .HasColumnType("int")

            [Property](Function(x) x.ImagesAdded) _
                .HasColumnName("ImagesAdded") _
                .IsRequired _
                .HasColumnType("int")

            [Property](Function(x) x.ImagesUpdated) _
                .HasColumnName("ImagesUpdated") _
                .IsRequired _
                .HasColumnType("int")

            [Property](Function(x) x.ImagesDeleted) _
                .HasColumnName("ImagesDeleted") _
                .IsRequired _
                .HasColumnType("int")

            [Property](Function(x) x.Errors) _
                .HasColumnName("Errors") _
                .IsRequired _
                .HasColumnType("int")

            [Property](Function(x) x.StartTime) _
                .HasColumnName("StartTime") _
                .IsRequired _
                .HasColumnType("datetime")

            ' EndTime has neither IsRequired nor IsOptional, so its nullability follows the
            ' property's own type: a nullable date allows a row to be saved without an end time.
            [Property](Function(x) x.EndTime) _
                .HasColumnName("EndTime") _
                .HasColumnType("datetime")

            [Property](Function(x) x.Completed) _
                .HasColumnName("Completed") _
                .IsRequired _
                .HasColumnType("bit")

            ' GeneralErrorMessage is also left unmarked and, being a string, is optional by
            ' convention. It is non-Unicode varchar with no length limit set.
            [Property](Function(x) x.GeneralErrorMessage) _
                .HasColumnName("GeneralErrorMessage") _
                .IsUnicode(False) _
                .HasColumnType("varchar")

            ' Completed and Manual both map to required bit columns, so each flag is always
            ' written as true or false.
            [Property](Function(x) x.Manual) _
                .HasColumnName("Manual") _
                .IsRequired _
                .HasColumnType("bit")

        End Sub

#End Region

    End Class

End Namespace
