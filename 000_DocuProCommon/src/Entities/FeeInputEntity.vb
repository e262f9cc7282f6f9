' Holds one fee input definition: display name, code, type, lookup group, PRIA name, order, length
' limit and an optional custom field link.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the FeeInputs table.
    ''' </summary>
    Public Class FeeInputEntity

        Public Property FeeInputID As Integer
        Public Property Name As String
        Public Property Code As String
        Public Property Type As String
        Public Property InternalType As String
        Public Property LookupGroup As String
        Public Property PRIAName As String
        Public Property SortOrder As Integer?
        ''' <summary>
        ''' Nothing means the column is NULL; this class enforces no limit itself.
        ''' </summary>
        Public Property MaxLength As Integer?
        Public Property CustomFieldID As Integer?

    End Class

End Namespace
