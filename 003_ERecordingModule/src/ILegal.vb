''' <summary>
''' The legal description of a document's property (lot, block, section, subdivision, township,
''' range and free text), keyed by document ID.
''' </summary>
Public Interface ILegal
    Property Id As Integer
    Property DocId As Integer
    Property Lot As String
    Property Block As String
    Property Section As String
    Property SubDivisionId As Integer
    Property LegalDescription As String
    Property Range As String
    Property Township As String
End Interface
