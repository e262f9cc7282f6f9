Imports System.Data.Entity
Imports SoldaZa.Data

''' <summary>
''' The in-memory stores of the test classes: each context's schema created once per store, and rows added to a
''' recording database's store.
''' </summary>
Public Module TestStore

    ''' <summary>Creates the schema of each context's store where it has none, then disposes the context.</summary>
    Public Sub Create(ParamArray contexts() As DbContext)
        For Each context In contexts
            Using context
                context.Database.CreateIfNotExists()
            End Using
        Next
    End Sub

    ''' <summary>Adds the rows (of any entity types) to the recording database's store in one save and returns them with their new ids.</summary>
    Public Function Add(Of T)(connectionString As String, ParamArray rows() As T) As T()
        Using context As New DocuProDataContext(connectionString)
            For Each row In rows
                context.Set(row.GetType()).Add(row)
            Next
            context.SaveChanges()
        End Using
        Return rows
    End Function

End Module
