' Holds one owner row of the business registration renewal report as plain properties with no
' logic. BusinessRegistrationID links the owner to its registration, and
' BusinessRegistrationOwnerID identifies the owner.
Namespace DocuProCommon.Reports.POCO

    ''' <summary>
    ''' An owner of a business registration on the renewal report.
    ''' </summary>
    Public Class BusinessRegistrationRenewalReportOwnerItem

        Public Property AbbreviatedState As String

        Public Property BusinessRegistrationID As Integer

        Public Property BusinessRegistrationOwnerID As Integer

        Public Property FullName As String

        Public Property OwnerAddress As String

        Public Property OwnerCity As String

        Public Property OwnerFirstName As String

        Public Property OwnerLastName As String

        Public Property OwnerPhone As String

        Public Property OwnerState As String

        Public Property OwnerZip As String

        ''' <summary>
        ''' Sort is a plain integer that nothing here sets or checks.
        ''' </summary>
        Public Property Sort As Integer

    End Class

End Namespace
