Namespace DocuProCommon.Enums

    ''' <summary>
    ''' ReportDefinitions.ReportType. Receipt is 1, the type release 2017.3 gives the receipt
    ''' layouts it inserts.
    ''' </summary>
    Public Enum ReportTypes
        Receipt = 1
        titlecertificate = 2
    End Enum

End Namespace
