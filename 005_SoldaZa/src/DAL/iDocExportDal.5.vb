' Enriches a batch of export document records with their custom fields, classes and collateral
' entries. Each loader collects the batch's DocumentIds, fetches the related rows in one call, and
' then builds a new result object per document. It does this with a group join plus
' DefaultIfEmpty, which gives one row per matched child or one row when nothing matched.
' DistinctBy on DocumentId then folds those repeated rows back to a single record each. The
' loaders copy different property sets, so the order in which they are called decides which
' enrichments survive.
Imports System.Data.Entity
Imports System.Text.RegularExpressions
Imports DocuPro.Common.Fields
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.iDocSync
Imports DocuProCommon.Utilities
Imports SoldaZa.My.Resources
Imports Microsoft.Practices.Prism.Logging
Imports MoreLinq

Namespace DAL
Partial Public Class iDocExportDal


    ''' <summary>
    ''' Attaches to each document the custom fields of its own field group. It returns new objects
    ''' and leaves the input list untouched. Assessors, Classes, Collaterals, Legals and
    ''' RelatedDocuments are not copied, so they keep their defaults on the returned records.
    ''' Running this after loaders that filled those properties would lose that data. FieldGroupID
    ''' and TabName are carried over here, but the other loaders do not copy them. This must
    ''' therefore run while the records still hold the FieldGroupID its join depends on.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.OnlyCallsUnitTestedMethodsOrCantBeTested)>
    Private Function _LoadCustomFields(documents As List(Of iDocEportTemporaryDocumentResult)) As List(Of iDocEportTemporaryDocumentResult)
        'Get the Custom Fields for the record
        Dim custFields = GetCustomFieldInformationForDocuments(documents.Select(Function(item) item.DocumentId).ToList())

        ' The join key is an anonymous type whose members are both declared with Key, so two keys
        ' are equal only when DocumentId and FieldGroupId both match. Fields stored for the same
        ' document under a different field group are excluded. For example, document 12 in group 4
        ' with field rows (12,4), (12,4) and (12,9) gets two fields. The From xx clause exists
        ' only to emit one row per matched field, with xx unused in the projection. When nothing
        ' matches, Fields becomes an empty list rather than Nothing.
        Dim custFieldRecord = From document In documents
                              Group Join cfi In custFields
                                  On New With {
                                      Key .DocumentId = document.DocumentId,
                                      Key .FieldGroupId = document.FieldGroupID
                                  } Equals New With {
                                      Key .DocumentId = cfi.DocumentId,
                                      Key .FieldGroupId = cfi.FieldGroupId
                                  }
                                  Into foundCustomFields =
                                  Group
                                  From xx In (foundCustomFields.DefaultIfEmpty())
                              Select New iDocEportTemporaryDocumentResult() With {
                                  .CustomFields = New DocumentCustomFields() With {.GroupName = document.FieldGroupName, .TabName = document.TabName, .Fields = foundCustomFields.ToList()},
                                  .DocumentId = document.DocumentId,
                                  .Number = document.Number,
                                  .RecordDateTime = document.RecordDateTime,
                                  .DocumentDate = document.DocumentDate,
                                  .Pages = document.Pages,
                                  .Parties = document.Parties,
                                  .ReturnTo = document.ReturnTo,
                                  .ReturnAddress1 = document.ReturnAddress1,
                                  .ReturnAddress2 = document.ReturnAddress2,
                                  .ReturnCity = document.ReturnCity,
                                  .ReturnState = document.ReturnState,
                                  .ReturnZip = document.ReturnZip,
                                  .ReturnDate = document.ReturnDate,
                                  .Restricted = document.Restricted,
                                  .ValidatedDate = document.ValidatedDate,
                                  .Notes = document.Notes,
                                  .Consideration = document.Consideration,
                                  .Description = document.Description,
                                  .FieldGroupID = document.FieldGroupID,
                                  .FieldGroupName = document.FieldGroupName,
                                  .FileNumber = document.FileNumber,
                                  .ReleasedBy = document.ReleasedBy,
                                  .ExpirationDate = document.ExpirationDate,
                                  .MortgageAmount = document.MortgageAmount,
                                  .InstrumentId = document.InstrumentId,
                                  .InstrumentName = document.InstrumentName,
                                  .IsInstrumentRestricted = document.IsInstrumentRestricted,
                                  .Book = document.Book,
                                  .Page = document.Page,
                                  .BookType = document.BookType,
                                  .Department = document.Department,
                                  .Type = document.Type,
                                  .VolCert = document.VolCert
                              }

        ' A document with three matching fields produced three identical rows above, and
        ' MoreLinq's DistinctBy keeps the first row for each DocumentId in input order. Any
        ' duplicate DocumentIds already present in the input list are also reduced to their first
        ' occurrence here.
        Dim output = custFieldRecord.DistinctBy(Function(item) item.DocumentId).ToList()
        Return output
    End Function

    ''' <summary>
    ''' Replaces each document's Classes with the classes fetched for its DocumentId and copies the
    ''' other enriched collections, including CustomFields, from the incoming record. FieldGroupID,
    ''' FieldGroupName and TabName are not among the copied properties and take their defaults. The
    ''' custom-field join therefore cannot match correctly on records that have passed through this
    ''' method.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.OnlyCallsUnitTestedMethodsOrCantBeTested)>
    Private Function _LoadClasses(documents As List(Of iDocEportTemporaryDocumentResult)) As List(Of iDocEportTemporaryDocumentResult)
        'Get the Classes for the record
        Dim classes = GetClassesForDocuments(documents.Select(Function(item) item.DocumentId).ToList())

        ' The join is on DocumentId alone. Classes is assigned the whole joined group, which is
        ' empty for a document with no classes. Because DefaultIfEmpty yields a single Nothing in
        ' that case, the document still produces exactly one row and is not dropped from the
        ' output.
        Dim classesRecord = From document In documents
                            Group Join documentClass In classes
                                On document.DocumentId Equals documentClass.DocumentId
                                Into foundClasses =
                                Group
                                From xx In (foundClasses.DefaultIfEmpty())
                            Select New iDocEportTemporaryDocumentResult() _
                        With {
                            .Assessors = document.Assessors,
                            .Classes = foundClasses,
                            .Collaterals = document.Collaterals,
                            .CustomFields = document.CustomFields,
                            .DocumentId = document.DocumentId,
                            .Legals = document.Legals,
                            .Number = document.Number,
                            .RecordDateTime = document.RecordDateTime,
                            .RelatedDocuments = document.RelatedDocuments,
                            .DocumentDate = document.DocumentDate,
                            .Pages = document.Pages,
                            .Parties = document.Parties,
                            .ReturnTo = document.ReturnTo,
                            .ReturnAddress1 = document.ReturnAddress1,
                            .ReturnAddress2 = document.ReturnAddress2,
                            .ReturnCity = document.ReturnCity,
                            .ReturnState = document.ReturnState,
                            .ReturnZip = document.ReturnZip,
                            .ReturnDate = document.ReturnDate,
                            .Restricted = document.Restricted,
                            .ValidatedDate = document.ValidatedDate,
                            .Notes = document.Notes,
                            .Consideration = document.Consideration,
                            .Description = document.Description,
                            .FileNumber = document.FileNumber,
                            .ReleasedBy = document.ReleasedBy,
                            .ExpirationDate = document.ExpirationDate,
                            .MortgageAmount = document.MortgageAmount,
                            .InstrumentId = document.InstrumentId,
                            .InstrumentName = document.InstrumentName,
                            .IsInstrumentRestricted = document.IsInstrumentRestricted,
                            .Book = document.Book,
                            .Page = document.Page,
                            .BookType = document.BookType,
                            .Department = document.Department,
                            .Type = document.Type,
                            .VolCert = document.VolCert
                        }

        ' For example, document 7 with classes A, B and C yields three rows, each holding the same
        ' three-item group. Keeping the first per DocumentId returns one record whose Classes
        ' contains A, B and C.
        Dim output = classesRecord.DistinctBy(Function(item) item.DocumentId).ToList()
        Return output
    End Function

    ''' <summary>
    ''' Replaces each document's Collaterals with the collateral rows fetched for its DocumentId,
    ''' using the same single-key join and row-folding as the class loader. CustomFields, Assessors,
    ''' Legals and RelatedDocuments are copied from the incoming record. FieldGroupID,
    ''' FieldGroupName and TabName are not copied and take their defaults in the new object.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.OnlyCallsUnitTestedMethodsOrCantBeTested)>
    Private Function _LoadCollateralInformation(documents As List(Of iDocEportTemporaryDocumentResult)) As List(Of iDocEportTemporaryDocumentResult)
        'Get the Collateral Information for the record
        Dim collateral = GetCollateralInformationForDocuments(documents.Select(Function(item) item.DocumentId).ToList())

        ' A document with no collateral rows still yields one row via DefaultIfEmpty, and its
        ' Collaterals is the empty group, not Nothing. A document with N collateral rows yields N
        ' rows that all carry the same N-item group.
        Dim collateralRecord = From document In documents
                               Group Join documentCollateral In collateral
                               On document.DocumentId Equals documentCollateral.DocumentId
                                   Into foundCollaterals =
                                   Group
                                  From xx In (foundCollaterals.DefaultIfEmpty())
                               Select New iDocEportTemporaryDocumentResult() _
                        With {
                            .Assessors = document.Assessors,
                            .Collaterals = foundCollaterals,
                            .CustomFields = document.CustomFields,
                            .DocumentId = document.DocumentId,
                            .Legals = document.Legals,
                            .Number = document.Number,
                            .RecordDateTime = document.RecordDateTime,
                            .RelatedDocuments = document.RelatedDocuments,
                            .DocumentDate = document.DocumentDate,
                            .Pages = document.Pages,
                            .Parties = document.Parties,
                            .ReturnTo = document.ReturnTo,
                            .ReturnAddress1 = document.ReturnAddress1,
                            .ReturnAddress2 = document.ReturnAddress2,
                            .ReturnCity = document.ReturnCity,
                            .ReturnState = document.ReturnState,
                            .ReturnZip = document.ReturnZip,
                            .ReturnDate = document.ReturnDate,
                            .Restricted = document.Restricted,
                            .ValidatedDate = document.ValidatedDate,
                            .Notes = document.Notes,
                            .Consideration = document.Consideration,
                            .Description = document.Description,
                            .FileNumber = document.FileNumber,
                            .ReleasedBy = document.ReleasedBy,
                            .ExpirationDate = document.ExpirationDate,
                            .MortgageAmount = document.MortgageAmount,
                            .InstrumentId = document.InstrumentId,
                            .InstrumentName = document.InstrumentName,
                            .IsInstrumentRestricted = document.IsInstrumentRestricted,
                            .Book = document.Book,
                            .Page = document.Page,
                            .BookType = document.BookType,
                            .Department = document.Department,
                            .Type = document.Type,
                            .VolCert = document.VolCert
                        }

        ' Collapses the per-collateral duplicates to one record per DocumentId, keeping the first
        ' in input order. The result has the same count and order as the distinct DocumentIds of
        ' the input list.
        Dim output = collateralRecord.DistinctBy(Function(item) item.DocumentId).ToList()
        Return output
    End Function

End Class
End Namespace
