Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Printers table.
    ''' </summary>
    Public Class PrinterEntity

        Public Property PrinterId As Integer
        Public Property Name As String
        Public Property Workstation As String

    End Class

End Namespace
