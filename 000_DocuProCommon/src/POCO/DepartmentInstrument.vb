Namespace DocuProCommon.POCO

    ''' <summary>
    ''' The link of an instrument to a department, with the fee structure it uses there.
    ''' </summary>
    Public Class DepartmentInstrument

        Public Property DepartmentInstrumentId As Integer

        Public Property DepartmentId As Integer?

        Public Property InstrumentId As Integer

        Public Property InstrumentName As String

        Public Property FeeStructureId As Integer?

    End Class

End Namespace
