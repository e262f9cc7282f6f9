Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the DeptInstruments table.
    ''' </summary>
    Public Class DepartmentInstrumentEntity

        Public Property DepartmentInstrumentId As Integer
        Public Property DepartmentId As Integer?
        Public Property InstrumentID As Integer?
        Public Property FeeStructureID As Integer?

    End Class

End Namespace
