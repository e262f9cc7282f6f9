Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' The custom fields of a document in the iDoc export, with their group and tab.
    ''' </summary>
    Public Class DocumentCustomFields

        Public Property GroupName As String

        Public Property TabName As String

        Public Property Fields As List(Of DocumentCustomFieldsField)

    End Class

End Namespace
