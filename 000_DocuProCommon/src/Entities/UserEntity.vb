Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Users table.
    ''' </summary>
    Public Class UserEntity

        Public Property UserId As Integer
        Public Property UserName As String
        Public Property FullName As String
        Public Property Password As String
        Public Property Title As String
        Public Property EmailSignature As String
        ''' <summary>
        ''' CashDrawerId is nullable, so a user may have no cash drawer.
        ''' </summary>
        Public Property CashDrawerId As Integer?
        ''' <summary>
        ''' Every flag from Active down is Boolean?, so each has three states, and a test that
        ''' accepts only True treats Nothing as off.
        ''' </summary>
        Public Property Active As Boolean?
        Public Property Internal As Boolean?
        Public Property RequireReceiptLogin As Boolean?
        Public Property WorkflowEnabled As Boolean?
        Public Property LockDeptFilter As Boolean?
        Public Property SystemUser As Boolean?
        Public Property TrackPrinting As Boolean?
        Public Property PublicPrinting As Boolean?

    End Class

End Namespace
