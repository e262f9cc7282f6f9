Namespace DocuProCommon.POCO.DataIntegrationWizard

    ''' <summary>
    ''' An image file name found in more than one place of the source folder, with those places.
    ''' </summary>
    Public Class DuplicateFileListing

        Public Property FileName As String

        Public Property LocationsFound As New List(Of String)

    End Class

End Namespace
