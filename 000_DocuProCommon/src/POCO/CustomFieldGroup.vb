Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A custom field group (tab) with its instruments and fields.
    ''' </summary>
    Public Class CustomFieldGroup

        Public Property FieldGroupId As Integer

        Public Property GroupName As String

        Public Property TabName As String

        Public Property AssociatedInstruments As List(Of InstrumentLite)

        Public Property Fields As List(Of CustomField)

    End Class

End Namespace
