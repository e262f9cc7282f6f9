Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the BusinessRegistrations table.
    ''' </summary>
    Public Class BusinessRegistrationEntity

        Public Property BusinessRegistrationID As Integer
        Public Property BusinessType As String
        Public Property BusinessName As String
        Public Property BusinessAddress As String
        Public Property BusinessCity As String
        Public Property BusinessState As String
        Public Property BusinessZip As String
        Public Property Phone As String
        Public Property Fax As String
        Public Property MailAddress As String
        Public Property MailCity As String
        Public Property MailState As String
        Public Property MailZip As String
        Public Property DocumentID As Integer?
        Public Property ExpirationDate As DateTime?
        Public Property DissolutionDate As DateTime?

    End Class

End Namespace
