Imports DocuProCommon.Enums

Namespace DocuProCommon.POCO

    ''' <summary>
    ''' One issue a validation found: its message, how severe it is and what it was found in.
    ''' </summary>
    Public Class ValidationItem

        Public Sub New(message As String, severity As ErrorSeverity, validationType As ValidationTypes)
            Me.Message = message
            Me.Severity = severity
            Me.ValidationType = validationType
        End Sub

        Public Property Message As String

        Public Property Severity As ErrorSeverity

        Public Property ValidationType As ValidationTypes

    End Class

End Namespace
