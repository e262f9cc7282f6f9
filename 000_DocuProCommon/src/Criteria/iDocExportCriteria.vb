' Holds the settings of an iDoc run as plain properties: what to select (last sync time, subset,
' filter option), where it goes (a local folder, an FTP server) and how the FTP transfer connects
' and retries.
Imports DocuProCommon.Enums

Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' The settings of one iDoc export or sync run.
    ''' </summary>
    Public Class iDocExportCriteria

        Public Property LastSyncDateTime As Date?

        Public Property EnableLogging As Boolean

        Public Property DebugMode As Boolean

        Public Property BaseExportFolder As String

        Public Property SubsetToExport As String

        Public Property FilterOption As iDocExportFilterOptions

        ''' <summary>
        ''' The local and FTP flags are separate Booleans, so a run may set either, both or neither.
        ''' </summary>
        Public Property LocalExport As Boolean

        Public Property FTPExport As Boolean

        Public Property ArchiveSegmentSize As Integer

        Public Property FTPRetryCount As Integer

        Public Property FTPTransferMode As FTPTransferMode

        Public Property FTPHost As String

        Public Property FTPPort As Integer

        Public Property FTPUsername As String

        Public Property FTPPassword As String

        Public Property RemoteFTPPath As String

    End Class

End Namespace
