Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Selects cash drawers: inactive ones too or not, and by workstation.
    ''' </summary>
    Public Class CashDrawerCriteria

        Public Property IncludeInactive As Boolean

        Public Property WorkstationFilter As String

    End Class

End Namespace
