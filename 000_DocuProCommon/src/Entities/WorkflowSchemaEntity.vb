Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the WorkflowSchemas table.
    ''' </summary>
    Public Class WorkflowSchemaEntity

        Public Property SchemaId As Integer
        Public Property SchemaName As String
        ''' <summary>
        ''' HelperDepartmentID and HelperInstrumentID are nullable, so a schema may leave either
        ''' unset.
        ''' </summary>
        Public Property HelperDepartmentID As Integer?
        Public Property HelperInstrumentID As Integer?
        ''' <summary>
        ''' Unlike the nullable helper ids above, the Helper flags and
        ''' WritePackageInternalNotesToDocument are plain Booleans, so they default to False and
        ''' cannot be Nothing.
        ''' </summary>
        Public Property HelperPrivateImage As Boolean
        Public Property HelperSameBookPageAsParent As Boolean
        Public Property HelperIndexFileNumberOnParent As Boolean
        Public Property HelperSameDocumentAsParent As Boolean
        Public Property HelperRelateToParentDocument As Boolean
        Public Property WritePackageInternalNotesToDocument As Boolean

    End Class

End Namespace
