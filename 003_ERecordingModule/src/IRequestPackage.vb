Imports ERecordingModule.Domain

''' <summary>
''' Disposable; each package should be disposed by its holder, along with the documents and
''' queue manager it carries.
''' </summary>
Public Interface IRequestPackage
    Inherits IEntityBase, IDisposable


    Property ePackageId As Integer
    Property RequestingParty As IRequestingParty
    Property ReceivingParty As IReceivingParty
    Property SubmittingParty As ISubmittingParty

    Property InternalAcctId As Integer
    Property VersionIdentifier As String

    Property Package As IPackage
    ''' <summary>
    ''' Read-only here, unlike the settable DateTimeOf on IRequest.
    ''' </summary>
    ReadOnly Property DateTimeOf As Nullable(Of DateTime)
    Property Status As IStatus
    Property OriginalXmlRequest As String
    Property XmlRelativePath As String
    Property XmlFileName As String
    Property PackageNumber As String

    Property SubmitterName As String

    Property DocumentCount As Nullable(Of Int32)

    Property HasAnnotations As Boolean 'INFO: For readonly determination against annotations or not against

    Property IsRehydrated As Boolean


    Property QueueManager As IQueueManager

    Property HasPriorRejection As Boolean


    ''' <summary>
    ''' Takes the document and error together so each rejection stays tied to the document it
    ''' concerns.
    ''' </summary>
    Sub AddDocumentRejection(document As IERecordDocument, rejection As IRecordingError)

    Function GetStartingWorkflowId() As Int32

    Property Comments As String


    Property MaxPayment As Nullable(Of Decimal) 'Added for deposit functionality SRS-045. Properties come from XML source

    Property ReceiptMemo As String


    ReadOnly Property FeesMessage As String 'Added for deposit functionality SRS-045. Properties come from XML source

End Interface
