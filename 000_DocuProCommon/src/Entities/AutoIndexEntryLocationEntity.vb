Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the AutoIndexEntryLocations table.
    ''' </summary>
    Public Class AutoIndexEntryLocationEntity

        Public Property EntryLocationId As Integer
        Public Property FieldEntryId As Integer?
        Public Property FoundTop As Integer?
        Public Property FoundLeft As Integer?
        Public Property FoundRight As Integer?
        Public Property FoundBottom As Integer?
        Public Property FoundPage As Integer?

    End Class

End Namespace
