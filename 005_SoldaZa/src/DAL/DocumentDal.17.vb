' Maps a document API search result item to a documentSetDocument, formatting its dates with one
' shared pattern.
Imports DocuProCommon.DocumentAPI
Imports DocuProCommon.DocumentAPI.Document

Namespace DAL
    Partial Public Class DocumentDal

        ''' <summary>
        ''' Twelve-hour clock with an AM/PM marker, and day and month abbreviations; these come from
        ''' the current culture, because ToString is given no provider.
        ''' </summary>
        Private Const api_request_datetime_format As String = "ddd d MMM hh:mm:ss tt yyyy"


        ''' <summary>
        ''' Document number, notes, dates and the other result fields go to
        ''' _LoadDocumentAPIResultFields as datafields; the instrument code fills both documenttype
        ''' and the mime type.
        ''' </summary>
        Private Function MapToDocumentSetDocument(document As DocumentAPISearchResultItem) As documentSetDocument

            ' Every result gets code "Public"; a missing LastModifiedDate gives an empty
            ' modificationdate rather than a formatted date.
            Return New documentSetDocument() _
        With {
            .code = "Public",
            .createdate = document.CreateDate.ToString(api_request_datetime_format),
            .datafields = _LoadDocumentAPIResultFields(document.Consideration, document.DocumentNumber, document.Notes,
                                                      document.ReturnAddressLine1, document.NumberOfPages,
                                                      document.ReceiptId, document.DocumentId,
                                                      document.RecordedDate, document.DocumentDate), 'load datafields
            .documentid = CStr(document.DocumentId), 'document primary key
            .documenttitle = document.DocumentNumber, 'use recorded document number for title
            .documenttype = document.InstrumentCode, 'instrument code
            .mimetype = String.Format("application/iDoc; type={0}", document.InstrumentCode), 'mime type includes instrument code
            .modificationdate = If(document.LastModifiedDate.HasValue _
                                , document.LastModifiedDate.Value.ToString(api_request_datetime_format) _
                                , String.Empty)
        }
        End Function

    End Class
End Namespace
