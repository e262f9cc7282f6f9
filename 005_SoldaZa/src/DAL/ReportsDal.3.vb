' Lays out legal descriptions for the PT55 report and reads report and receipt data.
' _FormatPT55Legal packs formatted legals into a main block of fixed 55-character lines, at most
' 550 characters, and lists the legals that follow as additional descriptions. Each query method
' opens its own DocuProDataContext from _connectionString, runs one query and disposes the context
' before returning.
Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure
Imports DocuProCommon
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO.Lookups
Imports DocuProCommon.Reports.Criteria
Imports DocuProCommon.Reports.POCO
Imports SoldaZa.Data

Namespace DAL
Partial Public Class ReportsDal

    ''' <summary>
    ''' Every legal needs a SortOrder, since ordering reads SortOrder.Value. lineCount starts at 1
    ''' and gains one per legal placed in the main block, so with sort orders 1, 2, 3 it ends one
    ''' past the last placed legal.
    ''' </summary>
    Private Function _FormatPT55Legal(legals As IEnumerable(Of LegalEntity), args As PT55ReportArgs) As PT55LegalResult
        Dim result As New PT55LegalResult
        Dim characterCount As Integer = 550
        Dim descriptionText As String = String.Empty
        Dim newDesc As String = String.Empty

        Dim lineCount As Integer = 1

        For Each legal As LegalEntity In legals.OrderBy(Function(item) item.SortOrder.Value)
            ' Every appended line is exactly 55 characters, so characterCount falls in steps of 55
            ' and reaches 0 after ten lines, which stops the loop.
            If characterCount < 55 Then
                Exit For
            End If

            Dim desc As String = _FormatLegalDescription(args, legal)
            Dim lgdCount = desc.Length

            ' The fit test uses the raw formatted length, taken before line breaks become spaces
            ' and before padding. A legal that fails it sets characterCount to 0, ending the loop
            ' at the next legal.
            If lgdCount <= characterCount Then
                Dim lgd = desc
                lgd = lgd.Replace(vbCrLf, " ")

                ' Each pass emits one line, until the legal is used up or the block holds 550
                ' characters, even partway through a legal.
                While lgdCount <> 0 And descriptionText.Length < 550
                    If lgd.Length >= 55 Then
                        Dim temp As String = lgd.Substring(0, 55)
                        Dim temp1 As String = lgd.Substring(temp.Length, lgd.Length - temp.Length)
                        ' A window without a space is cut at its full 55 characters.
                        Dim lastSpace As Integer = temp.LastIndexOf(" ", StringComparison.Ordinal)
                        ' Example: a 70-character legal whose last space in the first 55 is at
                        ' index 50 gives a 50-character line padded to 55. The window's last 5
                        ' characters, starting with that space, trim to 4 and join the 15 beyond
                        ' the window, so the second line is 19 characters padded to 55, and
                        ' characterCount becomes 440.
                        newDesc = temp.Substring(0, If(lastSpace < 0, temp.Length, lastSpace))
                        temp = Trim(temp.Substring(newDesc.Length, temp.Length - newDesc.Length)) & temp1
                        lgd = temp
                        newDesc = newDesc.PadRight(55, " "c)

                        descriptionText = descriptionText & newDesc

                        lgdCount = lgd.Length
                    Else
                        descriptionText = descriptionText & lgd.PadRight(55, " "c)
                        lgdCount = 0
                    End If

                End While
                characterCount = 550 - descriptionText.Length
                lineCount += 1

            Else
                characterCount = 0
            End If
        Next

        If newDesc.EndsWith(vbCrLf, StringComparison.Ordinal) Then
            newDesc = Left(newDesc, newDesc.Length - 4)
        End If

        If newDesc.Length > 400 Then
            If newDesc.Contains(vbCrLf) Then
                newDesc = Left(newDesc, newDesc.LastIndexOf(vbCrLf, StringComparison.Ordinal))
                lineCount -= 1
            End If
        End If

        result.MainLegalDescription = descriptionText

        Dim additionalLegals As New List(Of LegalEntity)

        ' With sort orders 1 to 4 and two legals placed, lineCount is 3, so legals 3 and 4 are
        ' listed in full. A null SortOrder compares as false and is left out.
        additionalLegals =
            legals.Where(Function(le) le.SortOrder >= lineCount).OrderBy(Function(le) le.SortOrder.Value).Select(Function(le) le).ToList

        For Each legal As LegalEntity In additionalLegals
            Dim desc As String = _FormatLegalDescription(args, legal)

            result.AdditionalLegalDescriptions.Add(New PT55Legal With {.LegalDescription = desc})
        Next

        Return result

    End Function

    ''' <summary>
    ''' Totals the given transactions' amounts per TransactionType, ordered by type. Voided
    ''' transactions and those with voided receipts are excluded, a null Void counting as not
    ''' voided, and IDs match as strings through CStr. A null affectsCash skips the cash filter.
    ''' Grouping runs in memory after ToList, and a null Amount makes Value throw.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccess)>
    Public Function GetReceiptAdjustmentSummaryItems(adjustmentTransactionIds As List(Of String), affectsCash As Boolean?) As List(Of AdjustmentSummaryItem)

        Using ctx As New DocuProDataContext(_connectionString)
            Dim unvoidedTransactions = ctx.TransactionEntities.Where(Function(item) Not item.Void.HasValue OrElse Not item.Void.Value)
            Dim unvoidedReceipts = ctx.ReceiptEntities.Where(Function(item) Not item.Void.HasValue OrElse Not item.Void.Value)

            Dim adjustmentQuery = unvoidedTransactions.Join(unvoidedReceipts,
                                                            Function(transactionEntity) transactionEntity.ReceiptId,
                                                            Function(receiptEntity) receiptEntity.ReceiptId,
                                                            Function(transactionEntity, receiptEntity) New With {transactionEntity, receiptEntity}).Where(Function(item) adjustmentTransactionIds.Contains(CStr(item.transactionEntity.TransactionId))).
                                                                                                                                                                                    Select(Function(item) New With {item.transactionEntity.AffectsCash, item.transactionEntity.Amount, item.transactionEntity.TransactionType})

            If affectsCash.HasValue Then
                adjustmentQuery = adjustmentQuery.Where(Function(item) item.AffectsCash = affectsCash.Value)
            End If

            Dim adjustments = adjustmentQuery.ToList

            Dim result = adjustments.GroupBy(Function(item) item.TransactionType).ToList.
                                     Select(Function(grouping) New AdjustmentSummaryItem With
                                                                    {.AdjustmentType = grouping.Key,
                                                                     .Total = grouping.Sum(Function(item) item.Amount.Value)}).OrderBy(
                                            Function(item) item.AdjustmentType)

            Return result.ToList
        End Using

    End Function

    ''' <summary>
    ''' Gives one report type's definitions sorted by name, with the name shown and the definition
    ''' ID as value.
    ''' </summary>
    Public Function GetReportDefinitionComboBoxItemsByReportType(reportType As ReportTypes) As List(Of StandardComboBoxItem)

        Using ctx As New DocuProDataContext(_connectionString)
            Dim items = (From reportDefinitionEntity In ctx.ReportDefinitionEntities
                         Where reportDefinitionEntity.ReportType = reportType
                         Order By reportDefinitionEntity.Name
                         Select New StandardComboBoxItem With
                                {
                                .DisplayText = reportDefinitionEntity.Name,
                                .Value = reportDefinitionEntity.ReportDefinitionId}).ToList

            Return items
        End Using

    End Function

    ''' <summary>
    ''' Returns Nothing when no definition has the ID; SingleOrDefault throws if several do.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccess)>
    Public Function GetReportLayoutData(reportDefinitionId As Integer) As String

        Using ctx As New DocuProDataContext(_connectionString)
            Dim layoutData = (From reportDefinitionEntity In ctx.ReportDefinitionEntities
                              Where reportDefinitionEntity.ReportDefinitionId = reportDefinitionId
                              Select data = reportDefinitionEntity.LayoutData).SingleOrDefault

            Return layoutData
        End Using

    End Function

    ''' <summary>
    ''' Returns the definition's Name under the same single-row rule as GetReportLayoutData.
    ''' </summary>
    Public Function GetReportName(reportDefinitionId As Integer) As String

        Using ctx As New DocuProDataContext(_connectionString)
            Dim layoutData = (From reportDefinitionEntity In ctx.ReportDefinitionEntities
                              Where reportDefinitionEntity.ReportDefinitionId = reportDefinitionId
                              Select reportDefinitionEntity.Name).SingleOrDefault

            Return layoutData
        End Using

    End Function

End Class
End Namespace
