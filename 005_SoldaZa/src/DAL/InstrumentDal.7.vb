' Writes changes to instruments and their related rows through the Entity Framework data context.
' Each method opens its own context from the shared connection string and disposes it before
' returning. Most methods load one row by key, change one column and save only if that row exists.
' The fee-structure and report-definition methods may instead insert or remove rows.
' UpdateInstrument takes an instrument graph built outside any context and marks each child row as
' new or changed by its key before attaching the instrument itself.
Imports DocuProCommon.Entities
Imports DocuProCommon.POCO.Lookups
Imports SoldaZa.Data
Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure
Imports DocuProCommon.Criteria
Imports DocuProCommon.POCO
Imports DocuProCommon.Criteria.Parameters

Namespace DAL
Partial Public Class InstrumentDal


    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.UI)>
    Public Sub UpdateBookTypeID(instrumentId As Integer, bookTypeId As Integer)
        Using context As New DocuProDataContext(_connectionString)
            ' SingleOrDefault throws if more than one instrument has this id. When none matches,
            ' nothing is written and no error is raised.
            Dim instrumentEntity = context.InstrumentEntities.
                                         Where(Function(i) i.InstrumentId = instrumentId).
                                         Select(Function(entity) entity).SingleOrDefault
            If instrumentEntity IsNot Nothing Then
                instrumentEntity.BookTypeId = bookTypeId
                ' Only BookTypeId has changed on the tracked entity, so only that column is
                ' written.
                context.SaveChanges()
            End If
        End Using
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.UI)>
    Public Sub UpdateFieldGroupId(instrumentId As Integer, fieldGroupId As Integer)
        Using context As New DocuProDataContext(_connectionString)
            ' This follows the same lookup-then-save pattern as UpdateBookTypeID, with the same
            ' silent no-op when the id is unknown.
            Dim instrumentEntity = context.InstrumentEntities.
                                         Where(Function(i) i.InstrumentId = instrumentId).
                                         Select(Function(entity) entity).SingleOrDefault
            If instrumentEntity IsNot Nothing Then
                instrumentEntity.FieldGroupId = fieldGroupId
                context.SaveChanges()
            End If
        End Using
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.UI)>
    Public Sub UpdateDepartmentInstrumentFeeStructureId(departmentId As Integer,
                                                        instrumentId As Integer,
                                                        feeStructureId As Integer?)
        Using context As New DocuProDataContext(_connectionString)
            ' The department and instrument ids are matched together. SingleOrDefault throws if
            ' the pair appears on more than one row.
            Dim deptInstEntity = context.DepartmentInstrumentEntities.
                                         Where(Function(x) CBool(x.DepartmentId = CType(departmentId, Integer?) And
                                                               x.InstrumentID = CType(instrumentId, Integer?))).
                                         Select(Function(entity) entity).
                                         SingleOrDefault
            If deptInstEntity IsNot Nothing Then
                ' An existing link is updated even when feeStructureId is Nothing or zero. This
                ' clears or zeroes the fee structure but keeps the row.
                deptInstEntity.FeeStructureID = feeStructureId
                context.SaveChanges()
            ElseIf _
                feeStructureId.HasValue AndAlso
                feeStructureId > 0 AndAlso
                departmentId > 0 Then

                ' A new link is created only for a positive fee structure and a positive
                ' department. For example, departmentId 3 with feeStructureId Nothing leaves the
                ' table unchanged. instrumentId is not checked here.
                deptInstEntity = New DepartmentInstrumentEntity()
                deptInstEntity.DepartmentId = departmentId
                deptInstEntity.InstrumentID = instrumentId
                deptInstEntity.FeeStructureID = feeStructureId
                context.DepartmentInstrumentEntities.Add(deptInstEntity)
                context.SaveChanges()
            End If
        End Using
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.UI)>
    Public Sub UpdateInstrument(instrument As InstrumentEntity)
        Using context As New DocuProDataContext(_connectionString)
            For Each deptInstEntity In instrument.DepartmentInstruments
                ' A key of zero means the row has never been saved, so it is inserted. Any other
                ' key is updated in place.
                If deptInstEntity.DepartmentInstrumentId = 0 Then
                    context.Entry(deptInstEntity).State = EntityState.Added
                Else
                    context.Entry(deptInstEntity).State = EntityState.Modified
                End If
            Next

            For Each insGrp In instrument.InstrumentGroups
                ' Instrument group links use the same rule: a zero key is inserted and any other
                ' key is updated.
                If insGrp.InstrumentGroupInstrumentId = 0 Then
                    context.Entry(insGrp).State = EntityState.Added
                Else
                    context.Entry(insGrp).State = EntityState.Modified
                End If
            Next

            ' The children were given their states above. The instrument is then marked Modified,
            ' so its scalar columns are written, and all rows go out in one SaveChanges.
            context.InstrumentEntities.Attach(instrument)
            Dim entry As DbEntityEntry(Of InstrumentEntity) = context.Entry(instrument)
            entry.State = EntityState.Modified
            context.SaveChanges()
        End Using
    End Sub

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.UI)>
    Public Sub UpdateInstrumentTypeReportDefinition(instrumentTypeId As Integer, reportType As DocuProCommon.Enums.ReportTypes, reportDefinitionId As Integer?)
        Using context As New DocuProDataContext(_connectionString)
            Dim shouldSave As Boolean = False
            ' The report type lives on the joined report definition, so the join is needed to pick
            ' this instrument's form of that type. SingleOrDefault throws if more than one such
            ' form exists.
            Dim existingFormEntity = (From instrumentFormEntity In context.InstrumentFormEntities
                                      Join reportDefinitionEntity In context.ReportDefinitionEntities
                                      On instrumentFormEntity.ReportDefinitionId Equals reportDefinitionEntity.ReportDefinitionId
                                      Where instrumentFormEntity.InstrumentId = instrumentTypeId And
                                      reportDefinitionEntity.ReportType = reportType
                                      Select instrumentFormEntity).SingleOrDefault

            ' Any existing form of this type is removed first. So the method replaces the form, or
            ' only deletes it when reportDefinitionId is Nothing or zero.
            If existingFormEntity IsNot Nothing Then
                context.InstrumentFormEntities.Remove(existingFormEntity)
                shouldSave = True
            End If

            ' For example, reportDefinitionId 7 removes the old form of this type and adds one
            ' pointing at 7. Both changes are committed by the single SaveChanges below.
            If reportDefinitionId IsNot Nothing AndAlso reportDefinitionId.Value <> 0 Then
                Dim newInstrumentFormEntity As New InstrumentFormEntity
                newInstrumentFormEntity.InstrumentId = instrumentTypeId
                newInstrumentFormEntity.ReportDefinitionId = CInt(reportDefinitionId)
                context.InstrumentFormEntities.Add(newInstrumentFormEntity)
                shouldSave = True
            End If

            ' This skips the database call when no form was found and none was requested.
            If shouldSave Then
                context.SaveChanges()
            End If
        End Using
    End Sub

End Class
End Namespace
