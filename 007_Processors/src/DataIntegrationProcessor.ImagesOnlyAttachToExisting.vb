' Writes the result files for an images-only run that attaches pages to existing documents,
' reading pages from the shared _imagesOnlyAttachToExistingResults field.
Imports DocuProCommon.Arguments
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.DataIntegrationWizard
Imports DocuProCommon.Utils.CFUtil

Partial Public Class DataIntegrationProcessor

  <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.NotTestable)>
  Private Sub _WriteImagesOnlyAttachToExistingDocumentsResults(args As DocuProCommon.Arguments.DataIntegrationWizardDataArgs)
    ' The summary file is written on every call, even when no documents exist.
    Call _WriteImagesOnlyAttachToExistingDocumentsSummaryFile(args)

    ' Detail files are chosen by each page's AddToDocumentPro flag: a run with both added and
    ' skipped pages gets both files, and a run where every page is added gets only this one.
    If _imagesOnlyAttachToExistingResults.DocumentsFromImages.Any(Function(item) item.Pages.Any(Function(image) image.AddToDocumentPro)) Then
      Call _WriteImagesOnlyAttachToExistingDocumentsImagesAddedDetailFile(args.IsValidating, args.BaseTitle, args.SecondaryTitle, args.ConnectionText)
    End If

    If _imagesOnlyAttachToExistingResults.DocumentsFromImages.Any(Function(item) item.Pages.Any(Function(image) image.AddToDocumentPro = False)) Then
      Call _WriteImagesOnlyAttachToExistingDocumentsImagesNotAddedDetailFile(args.IsValidating, args.BaseTitle, args.SecondaryTitle, args.ConnectionText)
    End If
  End Sub

End Class
