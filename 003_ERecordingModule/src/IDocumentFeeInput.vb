''' <summary>
''' A named fee input that keeps its value as text plus a type label, with validation and disposal.
''' </summary>
Public Interface IDocumentFeeInput
    Inherits IEntityBase, IDisposable

    Property Name As String
    Property Value As String
    Property ValueType As String

End Interface
