' Holds one historical index listing; ParentId holds another listing's id, or Nothing when the
' column is NULL.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the HistoricalIndexListings table.
    ''' </summary>
    Public Class HistoricalIndexListingEntity

        Public Property HistoricalIndexListingId As Integer
        Public Property Name As String
        ''' <summary>
        ''' In a VB If, a Boolean? that is Nothing counts as False, the same as an explicit False.
        ''' </summary>
        Public Property Restricted As Boolean?
        Public Property ParentId As Integer?
        Public Property Removed As Boolean?
        Public Property LastModifiedDateTime As DateTime?

    End Class

End Namespace
