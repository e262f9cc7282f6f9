Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The report engine a report layout is made for.
    ''' </summary>
    Public Enum ReportFormats
        CrystalReports
    End Enum

End Namespace
