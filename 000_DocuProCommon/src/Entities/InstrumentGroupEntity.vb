Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the InstrumentGroups table.
    ''' </summary>
    Public Class InstrumentGroupEntity

        Public Property InstrumentGroupId As Integer
        Public Property Name As String
        Public Property Description As String

    End Class

End Namespace
