' Creates, reads, updates and deletes the return-to record tied to a receipt item by passing each
' call unchanged to one data-access object built in the constructor. No validation or Nothing
' handling happens here, so results and exceptions come from the data layer. GetByReceiptItemId
' and DeleteReceiptItemReturnTo both take a receipt item id as their key.
#Region " Option Statements "

Option Explicit On
Option Infer Off
Option Strict On

#End Region

#Region " Imports "

Imports SoldaZa.DAL
Imports DocuProCommon
Imports DocuProCommon.Core
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

#End Region

Public Class ReceiptItemReturnToProcessor

#Region " Private Members "

    ''' <summary>
    ''' Assigned once, eagerly, in whichever constructor runs. The connection-string constructor
    ''' passes the string on without checking it.
    ''' </summary>
    Private ReadOnly _receiptItemReturnToDal As ReceiptItemReturnToDal

#End Region

#Region " Constructors "

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustConstructor)>
    Public Sub New()

        _receiptItemReturnToDal = New ReceiptItemReturnToDal()

    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustConstructor)>
    Public Sub New(connectionString As String)

        _receiptItemReturnToDal = New ReceiptItemReturnToDal(connectionString)

    End Sub

#End Region

#Region " Methods "

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Function AddReceiptItemReturnTo(returnEntity As ReceiptItemReturnToEntity) As Integer

        ' The Integer from the data layer is returned as it is, with no interpretation here.
        Return _receiptItemReturnToDal.AddReceiptItemReturnTo(returnEntity)

    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Function GetByReceiptItemId(receiptItemId As Integer) As ReceiptItemReturnToEntity

        Return _receiptItemReturnToDal.GetByReceiptItemId(receiptItemId)

    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Sub UpdateReceiptItemReturnTo(returnEntity As ReceiptItemReturnToEntity)

        _receiptItemReturnToDal.UpdateReceiptItemReturnTo(returnEntity)

    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Sub DeleteReceiptItemReturnTo(receiptItemId As Integer)

        _receiptItemReturnToDal.DeleteReceiptItemReturnTo(receiptItemId)

    End Sub

#End Region

End Class
