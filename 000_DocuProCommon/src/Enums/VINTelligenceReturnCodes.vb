Namespace DocuProCommon.Enums

    ''' <summary>
    ''' Titles.VINValidationResponse, the result of the VIN check; 10 (no result) is the column's default.
    ''' </summary>
    Public Enum VINTelligenceReturnCodes
        NotAvailable = 10
    End Enum

End Namespace
