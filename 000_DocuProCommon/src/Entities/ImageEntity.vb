' Holds one page image with its type, number and file location, tied to a document or a historical
' index by nullable ids.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Images table.
    ''' </summary>
    Public Class ImageEntity

        Public Property ImageId As Integer
        ''' <summary>
        ''' This and HistoricalIndexId may each be set or empty; this class does not require exactly
        ''' one of them.
        ''' </summary>
        Public Property DocumentId As Integer?
        Public Property HistoricalIndexId As Integer?
        Public Property PageNumber As Integer?
        Public Property ImageTypeId As Integer?
        Public Property RelativePath As String
        Public Property Filename As String
        Public Property LastModified As DateTime?
        Public Property ModifiedDate As DateTime?

    End Class

End Namespace
