Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the SectionTemplates table.
    ''' </summary>
    Public Class SectionTemplateEntity

        ''' <summary>
        ''' SectionTemplateId is a non-nullable Integer key; TownshipRangeSectionEntity carries a
        ''' SectionTemplateID of the same Integer type, but as a nullable value.
        ''' </summary>
        Public Property SectionTemplateId As Integer
        Public Property Name As String
        ''' <summary>
        ''' Thirty-two string cells follow in four groups, Nw, Ne, Sw and Se, each numbered 1 to 8;
        ''' none is typed or checked here, so any text or Nothing is accepted.
        ''' </summary>
        Public Property Nw1 As String
        Public Property Nw2 As String
        Public Property Nw3 As String
        Public Property Nw4 As String
        Public Property Nw5 As String
        Public Property Nw6 As String
        Public Property Nw7 As String
        Public Property Nw8 As String
        Public Property Ne1 As String
        Public Property Ne2 As String
        Public Property Ne3 As String
        Public Property Ne4 As String
        Public Property Ne5 As String
        Public Property Ne6 As String
        Public Property Ne7 As String
        Public Property Ne8 As String
        Public Property Sw1 As String
        Public Property Sw2 As String
        Public Property Sw3 As String
        Public Property Sw4 As String
        Public Property Sw5 As String
        Public Property Sw6 As String
        Public Property Sw7 As String
        Public Property Sw8 As String
        Public Property Se1 As String
        Public Property Se2 As String
        Public Property Se3 As String
        Public Property Se4 As String
        Public Property Se5 As String
        Public Property Se6 As String
        Public Property Se7 As String
        ''' <summary>
        ''' Se8 closes the set, so adding a cell means adding a property and keeping the 1 to 8
        ''' numbering the same in all four groups.
        ''' </summary>
        Public Property Se8 As String

    End Class

End Namespace
