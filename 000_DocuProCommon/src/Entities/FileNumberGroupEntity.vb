' Holds a file number group: label, auto-numbering switch, next number and a condition string.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the FileNumberGroups table.
    ''' </summary>
    Public Class FileNumberGroupEntity

        Public Property Id As Integer
        Public Property Name As String
        Public Property FieldLabel As String
        Public Property AutoFileEnabled As Boolean
        ''' <summary>
        ''' Incrementing past Integer.MaxValue throws OverflowException under VB's default checked
        ''' arithmetic.
        ''' </summary>
        Public Property NextAvailFileNumber As Integer?
        Public Property ConditionalStatement As String

    End Class

End Namespace
