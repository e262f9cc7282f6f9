' Reads the link between instruments and report definitions. Every query joins instrument form
' rows to report definition rows on the report definition id, then filters by instrument id and,
' where given, by report type. Each method opens its own data context from the class's connection
' string and disposes of it before returning, so callers get detached objects or a plain id, and
' no call order is needed.
Imports DocuProCommon.Enums
Imports DocuProCommon.TemplateEngine
Imports DocuProCommon.BusinessObjects
Imports DocuProCommon.Reporting
Imports System.Data.Entity
Imports DocuProCommon.Entities
Imports DocuProCommon.POCO
Imports SoldaZa.Data
Imports System.Data.SqlClient
Imports DocuProCommon.Extensions
Imports System.Net.Mime.MediaTypeNames
Imports System.Security.Claims

Namespace DAL


    Partial Public Class InstrumentDal

        Public Function GetInstrumentFormsForInstrumentAndReportType(instrumentTypes As List(Of Integer), reportType As ReportTypes) As List(Of InstrumentForm)
            Using ctx As New DocuProDataContext(_connectionString)
                ' Results are built into new InstrumentForm objects and materialized with ToList
                ' while the context is still open. An empty instrumentTypes list matches no rows
                ' and yields an empty list. An instrument with several forms of the same report
                ' type appears once per form.
                Dim ifList As List(Of InstrumentForm) = (From instrumentFormEntity As InstrumentFormEntity In ctx.InstrumentFormEntities
                                                         Join reportDefinitionEntity As ReportDefinitionEntity In ctx.ReportDefinitionEntities
                                                On instrumentFormEntity.ReportDefinitionId Equals reportDefinitionEntity.ReportDefinitionId
                                                         Where instrumentTypes.Contains(instrumentFormEntity.InstrumentId) And
                                                         reportDefinitionEntity.ReportType = reportType
                                                         Select New InstrumentForm With {
                .InstrumentId = instrumentFormEntity.InstrumentId,
                .ReportDefinitionId = instrumentFormEntity.ReportDefinitionId,
                .ReportyType = reportDefinitionEntity.ReportType
            }).ToList

                Return ifList
            End Using
        End Function
        Public Function GetReportDefinitionsForInstrumentType(instrumentTypeId As Integer) As List(Of ReportDefinition)
            Using ctx As New DocuProDataContext(_connectionString)
                ' Only the id and name of each definition are copied, sorted by name. Report type
                ' is not filtered here, so an instrument with three linked forms returns three
                ' entries.
                Dim ifList As List(Of ReportDefinition) = (From instrumentFormEntity As InstrumentFormEntity In ctx.InstrumentFormEntities
                                                           Join reportDefinitionEntity As ReportDefinitionEntity In ctx.ReportDefinitionEntities
                                                On instrumentFormEntity.ReportDefinitionId Equals reportDefinitionEntity.ReportDefinitionId
                                                           Where instrumentFormEntity.InstrumentId = instrumentTypeId
                                                           Order By reportDefinitionEntity.Name
                                                           Select New ReportDefinition With {
                .ReportDefinitionID = instrumentFormEntity.ReportDefinitionId,
                .ReportName = reportDefinitionEntity.Name
            }).ToList

                Return ifList
            End Using
        End Function
        Public Function GetReportDefinitionIdForInstrumentTypeAndReportType(instrumentTypeId As Integer, reportType As ReportTypes) As Integer
            Using ctx As New DocuProDataContext(_connectionString)
                ' SingleOrDefault returns 0 when the instrument has no form of that report type
                ' and throws when it has more than one, so callers must treat 0 as not found.
                Return (From instrumentFormEntity As InstrumentFormEntity In ctx.InstrumentFormEntities
                                              Join reportDefinitionEntity As ReportDefinitionEntity In ctx.ReportDefinitionEntities
                                                 On instrumentFormEntity.ReportDefinitionId Equals reportDefinitionEntity.ReportDefinitionId
                                              Where instrumentFormEntity.InstrumentId = instrumentTypeId And
                                                        reportDefinitionEntity.ReportType = reportType
                                              Select reportDefinitionEntity.ReportDefinitionId).SingleOrDefault
            End Using
        End Function

    End Class

End Namespace
