''' <summary>
''' A receipt identified by its own ID and linked to an e-package ID.
''' </summary>
Public Interface IReceipt
    Property ePackageId As Int32
    Property Id As Int32


End Interface
