' Answers three yes/no questions with one existence query each: whether any user is linked to a
' given cash drawer, and whether any payment type other than an excluded one already has the
' default-refund or the non-charge-default flag set. Each method opens and disposes its own data
' context, so the calls share no state and can be made in any order.
Imports Microsoft.VisualBasic
Imports System.Data.Common
Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure
Imports DocuPro.Security
Imports DocuProCommon
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.UIEntities
Imports DocuProCommon.UIEntities.Search
Imports SoldaZa.Data
Imports MoreLinq
Imports Prism.Utility

Namespace DAL
Partial Public Class ReceiptDal

#Region "Cash Drawer Logic"

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NoLogic)>
    Public Function DoesCashDrawerHaveUsersAssociated(cashDrawerId As Integer) As Boolean

        Using dbContext As New DocuProDataContext(_connectionString)

            ' When no user has this drawer id, Any() returns False.
            Return (From userEntity In dbContext.UserEntities
            Where userEntity.CashDrawerId = cashDrawerId).Any()

        End Using

    End Function

#End Region

#Region "Payment Type Default Logic"

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NoLogic)>
    Public Function DoPaymentTypesHaveDefaultRefundTypeSet(paymentTypeIdToExclude As Integer) As Boolean

        Using dbContext As New DocuProDataContext(_connectionString)

            ' A null DefaultRefund counts as unset. The excluded id lets the caller ask whether
            ' another row already holds the default: if only payment type 3 is flagged, excluding
            ' 3 returns False.
            Dim paymentTypes = (From paymentTypeEntity In dbContext.PaymentTypeEntities
            Where paymentTypeEntity.PaymentTypeID <> paymentTypeIdToExclude _
            AndAlso paymentTypeEntity.DefaultRefund.HasValue AndAlso paymentTypeEntity.DefaultRefund.Value).ToList()

            Return paymentTypes IsNot Nothing AndAlso paymentTypes.Any()

        End Using

    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NoLogic)>
    Public Function DoPaymentTypesHaveNonChargeDefaultSet(paymentTypeIdToExclude As Integer) As Boolean

        Using dbContext As New DocuProDataContext(_connectionString)

            ' NonChargeDefault follows the same rules: null counts as unset and the given id is
            ' skipped.
            Dim paymentTypes = (From paymentTypeEntity In dbContext.PaymentTypeEntities
            Where paymentTypeEntity.PaymentTypeID <> paymentTypeIdToExclude _
            AndAlso paymentTypeEntity.NonChargeDefault.HasValue AndAlso paymentTypeEntity.NonChargeDefault.Value).ToList()

            Return paymentTypes IsNot Nothing AndAlso paymentTypes.Any()

        End Using

    End Function

#End Region


End Class
End Namespace
