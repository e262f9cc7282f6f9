' Reads cash drawer, custom field group and custom field lookups into lists of
' StandardComboBoxItem, and finds the ID of the payment type named Cash. Each method opens its own
' DocuProDataContext and disposes it on return. Queries are built as deferred LINQ to Entities
' expressions, so optional filters join the single database query that ToList finally runs. The
' methods share no state beyond the connection string and can be called in any order.
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Criteria
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities
Imports DocuProCommon.POCO.Lookups
Imports SoldaZa.Data
Imports System.Data.Entity

Namespace DAL
    Partial Public Class ReceiptDal

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ToBeCovered)>
        Public Function GetCashDrawersForSelection(criteria As CashDrawerCriteria) As List(Of StandardComboBoxItem)

            Using context = New DocuProDataContext(_connectionString)

                ' Projects into an anonymous type that keeps Active and Workstation, so the
                ' filters below can use them before they are dropped from the final combo box
                ' items. A null Active counts as inactive.
                Dim qry = (From cashDrawerEntity In context.CashDrawerEntities
                           Order By cashDrawerEntity.Name
                           Select New With
                                  {
                                      .Active = cashDrawerEntity.Active.HasValue AndAlso
                                                 cashDrawerEntity.Active.Value,
                                      .DisplayText = cashDrawerEntity.Name,
                                      .Value = cashDrawerEntity.CashDrawerID,
                                      .Workstation = cashDrawerEntity.Workstation
                                  })

                ' A null, empty or whitespace filter lists drawers from every workstation.
                ' Otherwise the workstation must equal the filter.
                If Not String.IsNullOrWhiteSpace(criteria.WorkstationFilter) Then
                    qry = qry.Where(Function(result) result.Workstation = criteria.WorkstationFilter)
                End If

                ' Example: drawers with Active True, False and Nothing yield only the first unless
                ' IncludeInactive is set.
                If Not criteria.IncludeInactive Then qry = qry.Where(Function(result) result.Active = True)

                ' ToList runs the query while the context is still open. Returning the deferred
                ' query instead would fail once Using disposes the context.
                Return qry.Select(Function(result) New StandardComboBoxItem With
                                  {
                                      .DisplayText = result.DisplayText,
                                      .Value = result.Value
                                  }).ToList()

            End Using

        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ToBeCovered)>
        Public Function GetCashPaymentTypeID() As Integer

            Using context = New DocuProDataContext(_connectionString)


                Dim qry = (From paymentTypeEntity In context.PaymentTypeEntities
                                Where paymentTypeEntity.Name = "Cash"
                                Select PaymentTypeId = paymentTypeEntity.PaymentTypeID)

                ' Returns 0 when no payment type is named Cash, and throws
                ' InvalidOperationException when more than one is.
                Return qry.SingleOrDefault()

            End Using

        End Function

        Public Function GetCustomFieldGroupsForSelection() As List(Of StandardComboBoxItem)
            Using context = New DocuProDataContext(_connectionString)
                ' Every group is listed, sorted by GroupName, with no filtering.
                Dim qry = (From cfge In context.CustomFieldGroupEntities
                           Order By cfge.GroupName
                           Select New With
                                  {
                                      .DisplayText = cfge.GroupName,
                                      .Value = cfge.FieldGroupID
                                  })
                ' Materialized here so the rows are read before the context is disposed.
                Dim result = qry.Select(Function(r) New StandardComboBoxItem() With
                                            {
                                                .DisplayText = r.DisplayText,
                                                .Value = r.Value
                                            }).ToList()
                Return result
            End Using
        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ToBeCovered)>
        Public Function GetCustomFieldsForSelection() As List(Of StandardComboBoxItem)
            Using context = New DocuProDataContext(_connectionString)
                ' Same shape as the group query: every custom field, sorted by FieldName, with
                ' FieldId as the item value.
                Dim qry = (From customFieldEntity In context.CustomFieldEntities
                           Order By customFieldEntity.FieldName
                           Select New With
                                  {
                                      .DisplayText = customFieldEntity.FieldName,
                                      .Value = customFieldEntity.FieldId
                                  })
                Dim result = qry.Select(Function(r) New StandardComboBoxItem() With
                                            {
                                                .DisplayText = r.DisplayText,
                                                .Value = r.Value
                                            }).ToList()
                Return result
            End Using
        End Function


    End Class
End Namespace
