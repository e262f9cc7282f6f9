Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the MarriageWitnesses table.
    ''' </summary>
    Public Class MarriageWitnesseEntity

        Public Property WitnessId As Integer
        Public Property LicenseId As Integer?
        Public Property Name As String

    End Class

End Namespace
