Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Which parties of which documents to list; the primary party is the first (sort order 1).
    ''' </summary>
    Public Class PartyCriteria

        Public Property DocumentIds As New List(Of Integer)
        Public Property PartyType As DocuProCommon.Enums.PartyTypes?
        Public Property ExcludePrimary As Boolean
        Public Property OnlyPrimary As Boolean

    End Class

End Namespace
