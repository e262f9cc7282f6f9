Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of Options in the iDoc county database; OptionEntityMap maps it.
    ''' </summary>
    Public Class OptionEntity
        Public Property OptionId As Integer
        Public Property OptionKey As String
        Public Property OptionValue As String
    End Class

End Namespace
