' Read-only lookups of return methods and sources. Each method opens its own DocuProDataContext on
' the class's connection string, projects rows into DTOs or combo box items, and materializes the
' result before the context is disposed. No state is kept between calls, so they can be made in
' any order. Only GetReturnMethodsForSelection narrows its results, using the
' source-to-return-method link table.
Imports System.ComponentModel.DataAnnotations
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.Diagnostics.CodeAnalysis
Imports DocuPro.Security
Imports DocuProCommon
Imports DocuProCommon.Entities
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.Lookups
Imports SoldaZa.Infrastructure
Imports DocuPro.Common.Utils
Imports System.Data.OleDb
Imports SoldaZa.Data
Imports SoldaZa.DTO
Imports DocuProCommon.POCO.Messages
Imports System.Net.Mail
Imports DocuProCommon.Utils.Enums


Namespace DAL

    Partial Public Class DocumentDal

        Public Function GetReturnMethods() As List(Of DocumentReturnMethod)
            ' Stays empty only if the table has no rows, since the query result replaces it.
            Dim returnMethods = New List(Of DocumentReturnMethod)()

            Using Context = New DocuProDataContext(_connectionString)
                'Project the records returned into DocumentReturnMethod objects
                Dim q = From rme In Context.ReturnMethodEntities.OrderBy(Function(rme) rme.ReturnMethodName)
                Select New DocumentReturnMethod With {.ReturnMethodID = rme.ReturnMethodID,
                      .IsAssociatedWithSelectedSource = False,
                      .PrintBatchReturnLabel = rme.PrintBatchReturnLabel,
                      .PrintReceiptReturnLabel = rme.PrintReceiptReturnLabel,
                      .ReturnMethodName = rme.ReturnMethodName}
                ' ToList runs the query inside the Using block; a deferred query enumerated after
                ' the context is disposed would fail.
                returnMethods = q.ToList()
            End Using

            Return returnMethods
        End Function

        Public Function GetReturnMethodsForSelection(sourceFilter As Integer?) As List(Of StandardComboBoxItem)
            Dim returnMethods = New List(Of StandardComboBoxItem)()

            Using Context = New DocuProDataContext(_connectionString)
                Dim q As IQueryable(Of StandardComboBoxItem)
                'Project the records returned into the Selection objects
                Dim q1 = From rme In Context.ReturnMethodEntities.OrderBy(Function(rme) rme.ReturnMethodName)
                Select New StandardComboBoxItem With {.DisplayText = rme.ReturnMethodName,
                      .Value = rme.ReturnMethodID}

                ' Nothing means every return method. A source ID keeps only methods joined to that
                ' source in the link table.
                If sourceFilter Is Nothing Then
                    q = q1
                Else
                    ' If a method is linked to source 3 twice, the join yields two identical
                    ' items, which Distinct then collapses.
                    q = From result In q1
                    Join srme In Context.SourceReturnMethodsEntities On srme.ReturnMethodID Equals result.Value
                    Where srme.SourceID = sourceFilter
                    Order By result.DisplayText
                    Select result
                End If
                ' Sorting is applied again after Distinct because a SQL DISTINCT does not
                ' guarantee the ordering of the inner query.
                returnMethods = q.Distinct().OrderBy(Function(item) item.DisplayText).ToList()
            End Using

            Return returnMethods
        End Function

        Public Function GetReturnMethodName(returnMethodID As Integer) As String
            Dim returnMethodName As String

            Using Context = New DocuProDataContext(_connectionString)
                ' SingleOrDefault gives Nothing when no row matches the ID and throws if more than
                ' one row does.
                returnMethodName = (From rme In Context.ReturnMethodEntities
                                    Where rme.ReturnMethodID = returnMethodID
                                    Select rmName = rme.ReturnMethodName).SingleOrDefault()
            End Using

            Return returnMethodName
        End Function

        Public Function GetSourceName(sourceID As Integer) As String
            Dim sourceName As String

            Using Context = New DocuProDataContext(_connectionString)
                ' Same lookup rule as for return method names: Nothing for an unknown source ID,
                ' an exception for a duplicate.
                sourceName = (From se In Context.SourceEntities
                              Where se.SourceID = sourceID
                              Select seName = se.SourceName).SingleOrDefault()
            End Using

            Return sourceName
        End Function

        Public Function GetSourcesForSelection() As List(Of StandardComboBoxItem)
            Dim Sources = New List(Of StandardComboBoxItem)()

            Using Context = New DocuProDataContext(_connectionString)
                'Project the records returned into the Selection objects
                Dim q = From se In Context.SourceEntities.OrderBy(Function(se) se.SourceName)
                Select New StandardComboBoxItem With {.DisplayText = se.SourceName,
                      .Value = se.SourceID}
                Sources = q.ToList()
            End Using

            Return Sources
        End Function
    End Class
End Namespace
