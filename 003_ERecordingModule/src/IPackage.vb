Public Interface IPackage
    Inherits IEntityBase, IDisposable

    Property Number As String

    Property Comments As String

    Property Payment As IPayment

    Property Documents As List(Of IERecordDocument)

    ''' <summary>
    ''' Receipt is typed Object, so callers must cast it to the receipt type they expect.
    ''' </summary>
    Property Receipt As Object '<- custom receipt

    Property MaxPayment As Nullable(Of Decimal) 'Added for deposit functionality SRS-045. Properties come from XML source

End Interface
