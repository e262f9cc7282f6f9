Namespace DocuProCommon.Interfaces

    ''' <summary>
    ''' A row of one of the title look-up tables (makes, models, body types, colours, odometer flags).
    ''' </summary>
    Public Interface ITitleLookup

        Property Id As Integer

        Property Code As String

        Property Active As Boolean?

    End Interface

End Namespace
