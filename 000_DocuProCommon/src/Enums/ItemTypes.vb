Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The kind of item an event log entry is about (EventLog.ItemType; 2 is a document).
    ''' </summary>
    Public Enum ItemTypes
        Document = 2
        MarriageLicense
    End Enum

End Namespace
