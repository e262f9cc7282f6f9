' Read-only lookups over the instrument tables. Each method opens its own DocuProDataContext on
' the shared _connectionString and disposes it before returning, so methods can be called in any
' order. Every query is materialized with ToList or SingleOrDefault inside the Using block, so no
' deferred query is run after its context is gone. Results come back as entities, ID lists, or
' small objects for combo boxes, report forms and the document API.
Imports DocuProCommon.Entities
Imports DocuProCommon.POCO
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.DocumentAPI
Imports DocuProCommon.POCO.Lookups
Imports MoreLinq
Imports SoldaZa.Data

Namespace DAL
Partial Public Class InstrumentDal


#Region "Queries"
#Region "GetInstrumentByName"
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Database)>
    Public Function GetInstrumentByName(instrumentName As String) As InstrumentEntity
        Using db As New DocuProDataContext(_connectionString)
            ' Upper-casing both sides gives a case-insensitive name match. SingleOrDefault returns
            ' Nothing when no instrument matches and throws when two names differ only by case,
            ' such as "Deed" and "DEED".
            Return db.InstrumentEntities.Where(Function(instrumentEntity) instrumentEntity.Name.ToUpper() = instrumentName.ToUpper()).Select(Function(instrumentEntity) instrumentEntity).SingleOrDefault
        End Using
    End Function
#End Region

#Region "GetInstrumentFormsForInstrumentType"
    Public Function GetInstrumentFormsForInstrumentType(instrumentTypeId As Integer) As List(Of InstrumentForm)
        Using db As New DocuProDataContext(_connectionString)
            ' The inner join drops instrument forms whose ReportDefinitionId has no report
            ' definition. The parameter is compared against InstrumentId, and the stored report
            ' type number is cast to ReportTypes.
            Return (From instrumentFormEntity As InstrumentFormEntity In db.InstrumentFormEntities
                    Join reportDefinitionEntity As ReportDefinitionEntity In db.ReportDefinitionEntities On instrumentFormEntity.ReportDefinitionId Equals reportDefinitionEntity.ReportDefinitionId
                    Where instrumentFormEntity.InstrumentId = instrumentTypeId
                    Select New InstrumentForm With {.InstrumentId = instrumentFormEntity.InstrumentId,
                                                    .ReportDefinitionId = instrumentFormEntity.ReportDefinitionId,
                                                    .ReportyType = CType(reportDefinitionEntity.ReportType, ReportTypes)}).ToList
        End Using
    End Function
#End Region

#Region "GetInstrumentGroupComboBoxItems"
    Public Function GetInstrumentGroupComboBoxItems() As List(Of StandardComboBoxItem)
        Using db As New DocuProDataContext(_connectionString)
            ' Sorting happens in the query, so items reach the combo box alphabetical by group
            ' name, each carrying the group ID as its value.
            Return (From instrumentGroup As InstrumentGroupEntity In db.InstrumentGroupEntities.OrderBy(Function(instrumentGroup) instrumentGroup.Name)
                    Select New StandardComboBoxItem With {.DisplayText = instrumentGroup.Name, .Value = instrumentGroup.InstrumentGroupId}).ToList
        End Using
    End Function
#End Region
#Region "GetInstrumentIDsAssciatedToBookType"
    Public Function GetInstrumentIDsAssciatedToBookType(bookTypeID As Integer) As List(Of Integer)
        Using db As New DocuProDataContext(_connectionString)
            ' BookTypeId can be Nothing, and comparing it yields Nothing. The If turns that into
            ' False, so instruments with no book type are left out. IDs come back in
            ' instrument-name order, not ID order.
            Return (From instrumentEntity As InstrumentEntity In db.InstrumentEntities
                    Where If(instrumentEntity.BookTypeId = bookTypeID, False)
                    Order By instrumentEntity.Name
                    Select instrumentEntity.InstrumentId).ToList()
        End Using
    End Function

#End Region
#Region "GetInstrumentIDsAssciatedToCustomFieldGroup"
    Public Function GetInstrumentIDsAssciatedToCustomFieldGroup(fieldGroupId As Integer) As List(Of Integer)
        Using db As New DocuProDataContext(_connectionString)
            ' The same null handling applies to FieldGroupId: instruments with no field group are
            ' excluded, and IDs are ordered by instrument name.
            Return (From instrumentEntity As InstrumentEntity In db.InstrumentEntities
                    Where If(instrumentEntity.FieldGroupId = fieldGroupId, False)
                    Order By instrumentEntity.Name
                    Select instrumentEntity.InstrumentId).ToList()
        End Using
    End Function

#End Region

#Region "GetInstrumentIdsForDepartments"
    Public Function GetInstrumentIdsForDepartments(departmentIds As List(Of Integer)) As List(Of Integer)
        Using db As New DocuProDataContext(_connectionString)
            ' The ID list becomes a membership test in the query, and an empty list gives an empty
            ' result. The HasValue condition keeps rows without an instrument, so
            ' InstrumentID.Value is only read where a value exists.
            Return (From deptInstrumentEntity As DepartmentInstrumentEntity In db.DepartmentInstrumentEntities
                    Where departmentIds.Contains(deptInstrumentEntity.DepartmentId.Value) And deptInstrumentEntity.InstrumentID.HasValue
                    Select deptInstrumentEntity.InstrumentID.Value).ToList()
        End Using
    End Function

#End Region

#Region "GetInstrumentsForDocumentAPI"
    Public Function GetInstrumentsForDocumentAPI() As List(Of APIInstrument)
        Using db As New DocuProDataContext(_connectionString)
            ' The first pass pulls only name and code, ordered by code, into memory.
            Dim instruments = (From instrumentEntity As InstrumentEntity In db.InstrumentEntities.OrderBy(Function(instrumentEntity) instrumentEntity.Code)
                               Select New APIInstrument() With {
                                              .Name = instrumentEntity.Name,
                                              .Code = instrumentEntity.Code
                                           }).ToList()

            ' The second pass keeps that order and replaces a null, empty or whitespace-only code
            ' with String.Empty. For example, a code of "  " is returned as "".
            Return instruments.Select(Function(item)
                                          Return New APIInstrument() With {
                                          .Name = item.Name,
                                          .Code = If(Not String.IsNullOrWhiteSpace(item.Code), item.Code, String.Empty)
                                          }
                                      End Function).ToList()
        End Using
    End Function

#End Region
#End Region

End Class
End Namespace
