Namespace DocuProCommon.Enums

    ''' <summary>
    ''' PrintQueue.PrintQueueStatusID: the state of a print queue. Only Open is named by the code.
    ''' </summary>
    Public Enum PrintQueueStatusEnum
        Open = 1
    End Enum

End Namespace
