Imports DocuProCommon.Enums

Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Filters of the party lists: documents, party type and the primary (first) party.
    ''' </summary>
    Public Class PartyCriteria

        Public Property DocumentIds As List(Of Integer)

        Public Property ExcludePrimary As Boolean

        Public Property OnlyPrimary As Boolean

        Public Property PartyType As PartyTypes

    End Class

End Namespace
