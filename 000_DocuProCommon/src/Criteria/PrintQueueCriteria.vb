Imports DocuProCommon.Enums

Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Selects print queues by status, user and workstation; a filter left unset selects all.
    ''' </summary>
    Public Class PrintQueueCriteria

        Public Property StatusFilter As PrintQueueStatusEnum?

        Public Property UserIdFilter As Integer?

        Public Property WorkstationFilter As String

    End Class

End Namespace
