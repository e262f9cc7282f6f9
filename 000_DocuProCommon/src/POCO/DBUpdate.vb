Namespace DocuProCommon.POCO

    ''' <summary>
    ''' One release note of a database update: what it changes and the release that brings it.
    ''' Every migration lists these through IDBUpdate.UpdateDescriptions.
    ''' </summary>
    Public Class DBUpdate

        Public Sub New(description As String, releaseVersion As String)
            Me.Description = description
            Me.ReleaseVersion = releaseVersion
        End Sub

        Public Property Description As String

        Public Property ReleaseVersion As String

    End Class

End Namespace
