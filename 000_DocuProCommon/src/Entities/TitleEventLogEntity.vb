Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the TitlesEventLog table.
    ''' </summary>
    Public Class TitleEventLogEntity

        Public Property EntryId As Integer
        Public Property Title As String
        Public Property Details As String
        Public Property Workstation As String
        Public Property ActionType As String
        Public Property UserId As Integer?
        ''' <summary>
        ''' EventDateTime and EntryDateTime are separate nullable values that nothing here sets, and
        ''' TitleId is nullable too, so an entry may exist without any title row.
        ''' </summary>
        Public Property EventDateTime As DateTime?
        Public Property TitleId As Integer?
        Public Property EntryDateTime As DateTime?

    End Class

End Namespace
