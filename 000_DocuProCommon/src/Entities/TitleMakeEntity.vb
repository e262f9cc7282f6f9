Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the TitleMakes table.
    ''' </summary>
    Public Class TitleMakeEntity
        Implements DocuProCommon.Interfaces.ITitleLookup

        Public Property Id As Integer Implements DocuProCommon.Interfaces.ITitleLookup.Id
        Public Property Code As String Implements DocuProCommon.Interfaces.ITitleLookup.Code
        Public Property Name As String
        Public Property Active As Boolean? Implements DocuProCommon.Interfaces.ITitleLookup.Active

    End Class

End Namespace
