Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A document number of a data-integration file and what the run found and did for it.
    ''' </summary>
    Public Class DataIntegrationWizardDocument

        Public Sub New(documentNumber As String, existsInDocumentPro As Boolean)
            Me.DocumentNumber = documentNumber
            Me.WasFoundInSystemOrSource = existsInDocumentPro
        End Sub

        Public Property DocumentNumber As String

        Public Property WasFoundInSystemOrSource As Boolean

        Public Property WasOrWillBeAdded As Boolean

        Public Property WasOrWillBeDeleted As Boolean

        Public Property HasMappedImages As Boolean

        Public Property IsAssociatedWithPrintQueue As Boolean

        Public Property IsAssociatedWithReceipt As Boolean

        ''' <summary>The page numbers of the document's mapped images that were found.</summary>
        Public Property Images As New List(Of Integer)

        Public Property ImagesDeletedFromDatabase As New List(Of String)

        Public Property ImagesFoundOnDisk As New List(Of String)

        Public Property ImagesDeletedFromDisk As New List(Of String)

        Public Property ImagesErrorWhileDeleting As New List(Of String)

        Public Property ImagesNotFoundOnDisk As New List(Of String)

    End Class

End Namespace
