' Holds one instrument type's setup: name, code, party and document labels, and links to book
' type, fee structure, field group, workflow schema, file number group and e-recording schema.
' Most switches, such as which tabs show and which reports apply, are Boolean?, so a NULL column
' stays Nothing, which a VB If treats as False.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Instruments table.
    ''' </summary>
    Public Class InstrumentEntity

        Public Property InstrumentId As Integer
        Public Property Name As String
        Public Property Code As String
        Public Property Party1 As String
        Public Property Party2 As String
        Public Property DocLabel As String
        Public Property DocumentLabel2 As String
        Public Property BookTypeId As Integer?
        Public Property FeeStructureId As Integer?
        Public Property IsDocumentType As Boolean?
        Public Property Active As Boolean?
        Public Property CanRelease As Boolean?
        Public Property Restricted As Boolean?
        Public Property FieldGroupId As Integer?
        Public Property ShowMainTab As Boolean?
        ''' <summary>
        ''' Unlike the other Show flags this is a plain Boolean, so it reads False rather than
        ''' Nothing when not set.
        ''' </summary>
        Public Property ShowNotesTab As Boolean
        Public Property ShowFeeTab As Boolean?
        Public Property ShowRelatingTab As Boolean?
        Public Property ShowLegalsTab As Boolean?
        Public Property ShowExtendedTab As Boolean?
        Public Property ShowAssessorTab As Boolean?
        Public Property ShowCollateralTab As Boolean?
        Public Property LienSearch As Boolean?
        Public Property WorkflowSchemaId As Integer?
        Public Property SalesReport As Boolean?
        Public Property ERecord As Boolean?
        Public Property MortgageRegistration As Boolean?
        Public Property PT55 As Boolean?
        Public Property FileNumberGroupId As Integer?
        Public Property HasLabelsDefined As Boolean?
        Public Property ERecordingSchemaId As Integer?
        Public Property ExportToiDoc As Boolean?
        Public Property ShowBirthTab As Boolean?
        Public Property ShowDeathTab As Boolean?
        Public Property ShowCPLTab As Boolean?
        Public Property ShowBusinessRegistrationTab As Boolean?

        ''' <summary>
        ''' Both lists start empty for each instance and hold link rows, not the groups or
        ''' departments themselves.
        ''' </summary>
        Public Overridable Property InstrumentGroups As ICollection(Of InstrumentGroupInstrumentEntity) = New List(Of InstrumentGroupInstrumentEntity)
        Public Overridable Property DepartmentInstruments As ICollection(Of DepartmentInstrumentEntity) = New List(Of DepartmentInstrumentEntity)

    End Class

End Namespace
