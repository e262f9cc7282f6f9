Namespace DocuProCommon.Arguments

    ''' <summary>
    ''' A public-printing job whose fees are to be calculated: the department, instrument and documents to print.
    ''' </summary>
    Public Class CalculatePublicPrintingFeeArgs

        Public Property PublicPrintingDepartmentId As Integer

        Public Property PublicPrintingInstrumentId As Integer

        Public Property DocumentsToPrint As List(Of POCO.PrintingDocument) = New List(Of POCO.PrintingDocument)

        Public Property Certified As Boolean

    End Class

End Namespace
