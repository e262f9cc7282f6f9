Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A rejected e-recording package that a resubmitted package names as its prior package.
    ''' </summary>
    Public Class PriorPackage

        Public Property PackageNumber As String

        Public Property PriorPackageNumber As String

        Public Property RejectedOn As Date

        Public Property Details As String

        Public Property QDocumentRejections As IQueryable(Of DocumentRejection)

    End Class

End Namespace
