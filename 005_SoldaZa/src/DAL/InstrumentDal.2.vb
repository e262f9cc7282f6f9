' Reads instruments through an Entity Framework data context opened per call from
' _connectionString and returns plain lists of POCOs. The two associated-instrument methods share
' one filter and sort and differ only in which key fills AssociatedObjectId. The duplicate-name
' method groups instrument names. The department method joins instruments to their department
' links. Each query is materialized with ToList inside its Using block, because a deferred query
' run after the context is disposed would fail.
Imports System.Data.Entity
Imports DocuProCommon.POCO

Namespace DAL
Partial Public Class InstrumentDal

    ''' <summary>
    ''' Gets a list of associated instruments to associate with new document type
    ''' </summary>
    Public Function GetBookTypeAssociatedInstrumentsList() As List(Of AssociatedInstrument)
        Using ctx = New Data.DocuProDataContext(_connectionString)
            ' Rows whose IsDocumentType or Active is null or false are left out.
            ' AssociatedObjectId carries the instrument's book type id.
            Return (From instrumentEntity In ctx.InstrumentEntities
                    Where instrumentEntity.IsDocumentType.HasValue _
            AndAlso instrumentEntity.IsDocumentType.Value _
            AndAlso instrumentEntity.Active.HasValue _
            AndAlso instrumentEntity.Active
                    Order By instrumentEntity.Name
                    Select New AssociatedInstrument() With
                    {
                        .InstrumentName = instrumentEntity.Name,
                        .InstrumentID = instrumentEntity.InstrumentId,
                        .AssociatedObjectId = instrumentEntity.BookTypeId
                    }).ToList()
        End Using
    End Function


    ''' <summary>
    ''' Gets a list of associated instruments to associate with new field group
    ''' </summary>
    Public Function GetCustomFieldGroupAssociatedInstrumentsList() As List(Of AssociatedInstrument)
        ' Uses the same filter and name order as the book type list, so the two lists line up row
        ' for row when the data is unchanged.
        Using ctx = New Data.DocuProDataContext(_connectionString)
            ' Only AssociatedObjectId differs from the book type query: here it carries
            ' FieldGroupId.
            Return (From instrumentEntity In ctx.InstrumentEntities
                    Where instrumentEntity.IsDocumentType.HasValue _
            AndAlso instrumentEntity.IsDocumentType.Value _
            AndAlso instrumentEntity.Active.HasValue _
            AndAlso instrumentEntity.Active
                    Order By instrumentEntity.Name
                    Select New AssociatedInstrument() With
                    {
                        .InstrumentName = instrumentEntity.Name,
                        .InstrumentID = instrumentEntity.InstrumentId,
                        .AssociatedObjectId = instrumentEntity.FieldGroupId
                    }).ToList()
        End Using
    End Function

    ''' <summary>
    ''' Gets a list of names of duplicated instruments
    ''' </summary>
    Public Function GetDuplicatedInstrumentNames() As List(Of String)
        Using ctx = New Data.DocuProDataContext(_connectionString)
            ' The query groups on the name itself and keeps groups with more than one row. For
            ' example, names A, A, B give the list with just A. Each duplicated name appears once,
            ' however many times it repeats.
            Return ctx.InstrumentEntities.Select(Function(ie) ie.Name) _
                    .GroupBy(Function(item) item) _
                    .Where(Function(item) item.Count > 1) _
                    .Select(Function(item) item.Key).ToList()
        End Using
    End Function

    ''' <summary>
    ''' Gets the instruments associated witha department for specific fee structure
    ''' </summary>
    ''' <param name="feeStructureId">Associted fee structure id</param>
    ''' <param name="departmentId">Department id</param>
    ''' <returns>Instrument id, Department id and Fee structure id</returns>
    Public Function GetFeeStructureDepartmentInstruments(feeStructureId As Integer, departmentId As Integer) As List(Of DepartmentInstrument)
        Using ctx = New Data.DocuProDataContext(_connectionString)
            ' The inner join drops instruments that have no department link. A link passes when
            ' its fee structure is unset, 0, or equal to feeStructureId. For example, with id 5,
            ' links holding null, 0 and 5 pass and a link holding 3 is dropped. An instrument with
            ' several passing links appears once per link.
            Return (From instrumentEntity In ctx.InstrumentEntities
                    Join departmentInstrumentEntity In ctx.DepartmentInstrumentEntities On instrumentEntity.InstrumentId Equals departmentInstrumentEntity.InstrumentID
                    Where (Not departmentInstrumentEntity.FeeStructureID.HasValue OrElse departmentInstrumentEntity.FeeStructureID.Value = 0 OrElse departmentInstrumentEntity.FeeStructureID = feeStructureId) And
                    departmentInstrumentEntity.DepartmentId = departmentId
                    Order By instrumentEntity.Name
                    Select New DepartmentInstrument With {
                        .FeeStructureId = departmentInstrumentEntity.FeeStructureID,
                        .DepartmentId = departmentInstrumentEntity.DepartmentId,
                        .DepartmentInstrumentId = departmentInstrumentEntity.DepartmentInstrumentId,
                        .InstrumentId = instrumentEntity.InstrumentId,
                        .InstrumentName = instrumentEntity.Name
                    }).ToList
        End Using
    End Function


End Class
End Namespace
