Namespace DocuProCommon.POCO

    ''' <summary>
    ''' An unreleased lien with the details of its title.
    ''' </summary>
    Public Class TitleLien

        Public Property Amount As Decimal?

        Public Property IssueDate As DateTime?

        Public Property LienHolderInformation As String

        Public Property LienId As Integer

        Public Property Line1Info As String

        Public Property Line2Info As String

        Public Property Line3Info As String

        Public Property Line4Info As String

        Public Property Owner As String

        Public Property Released As Boolean?

        Public Property TitleId As Integer

        Public Property TitleNumber As String

        Public Property Vin As String

        Public Property Year As Integer?

        Public Property Make As String

    End Class

End Namespace
