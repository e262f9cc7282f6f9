Namespace Domain
    ''' <summary>
    ''' Where a party is found; IParty and IContactParty carry one.
    ''' </summary>
    Public Class Location
    End Class
End Namespace
