Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports SoldaZa.Data

Namespace DAL
''' <summary>
''' Each method opens and disposes its own context, so nothing is tracked between calls.
''' </summary>
Public Class DepartmentDal

#Region " Class Level Variables "

    Private ReadOnly _connectionString As String

#End Region

#Region " Constructors "

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PassThroughCode)>
    Public Sub New()
        ' Falls back to the connection string in the application settings.
        Me._connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PassThroughCode)>
    Public Sub New(connectionString As String)
        Me._connectionString = connectionString
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Returns Nothing when no department has this id.
    ''' </summary>
    Public Function GetDepartmentName(departmentId As Integer) As String

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            Return (From de In objDocuProDataContext.DepartmentEntities
                    Where de.DepartmentId = departmentId
                    Select de.DepartmentName).SingleOrDefault()

        End Using

    End Function

    ''' <summary>
    ''' The fee structure the department gives the instrument, with its active fee items; Nothing
    ''' when the department has no fee structure for the instrument.
    ''' </summary>
    Public Function GetFeeStructureForDepartmentAndInstrument(departmentId As Integer, instrumentId As Integer) As FeeStructure

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            Dim feeStructure = (From die In objDocuProDataContext.DepartmentInstrumentEntities
                                Join fse In objDocuProDataContext.FeeStructureEntities On die.FeeStructureID Equals fse.FeeStructureID
                                Where die.DepartmentId = departmentId And die.InstrumentID = instrumentId
                                Select New FeeStructure With {.FeeStructureId = fse.FeeStructureID, .Name = fse.Name, .IsActive = fse.Active}).FirstOrDefault()

            If feeStructure IsNot Nothing Then
                Dim feeStructureId As Integer = feeStructure.FeeStructureId
                feeStructure.FeeItems = (From fie In objDocuProDataContext.FeeItemEntities
                                         Where fie.FeeStructureId = feeStructureId And fie.Active
                                         Order By fie.FeeItemId
                                         Select New FeeItem With {.FeeItemId = fie.FeeItemId, .FeeStructureId = fie.FeeStructureId, .Name = fie.Name, .Formula = fie.Formula, .IsActive = fie.Active}).ToList()
            End If

            Return feeStructure

        End Using

    End Function

    ''' <summary>
    ''' True only when the department is flagged for export to iDoc; an unknown department or a
    ''' null flag gives False.
    ''' </summary>
    Public Function IsDepartmentFlaggedForIDoc(departmentId As Integer) As Boolean

        Using objDocuProDataContext As DocuProDataContext = New DocuProDataContext(Me._connectionString)

            Return (From de In objDocuProDataContext.DepartmentEntities
                    Where de.DepartmentId = departmentId And de.ExportToiDoc.HasValue AndAlso de.ExportToiDoc.Value).Any()

        End Using

    End Function

#End Region

End Class
End Namespace
