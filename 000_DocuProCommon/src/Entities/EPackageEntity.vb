' Holds one received e-package's header: number, submitter, contact, XML location, vendor, status
' and workflow task.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ePackage table.
    ''' </summary>
    Public Class EPackageEntity

        Public Property EPackageID As Integer
        Public Property PackageNumber As String
        Public Property SubmitterName As String
        ''' <summary>
        ''' The XML location is split into a relative path and a file name; this class does not join
        ''' them.
        ''' </summary>
        Public Property XMLRelativePath As String
        Public Property XMLFileName As String
        Public Property ContactName As String
        Public Property ContactType As String
        Public Property ContactValue As String
        Public Property GovToGovePackageFileName As String
        Public Property IsGovToGov As Boolean
        Public Property EVendorID As Integer?
        Public Property StatusID As Integer?
        Public Property DateTimeReceived As DateTime?
        Public Property WorkflowTaskID As Integer?
        ''' <summary>
        ''' Stored as given; nothing here counts the package's documents to fill it.
        ''' </summary>
        Public Property DocumentCount As Integer?
        Public Property PriorPackageNumber As String

    End Class

End Namespace
