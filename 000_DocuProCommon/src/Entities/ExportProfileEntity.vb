' Holds a saved export setup: name, department and class filters, workstation, login, control
' state and the time of the last export.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ExportProfiles table.
    ''' </summary>
    Public Class ExportProfileEntity

        Public Property ProfileID As Integer
        Public Property Name As String
        Public Property DeptFilterList As String
        Public Property Workstation As String
        Public Property ClassFilterList As String
        Public Property Username As String
        Public Property Password As String
        ''' <summary>
        ''' Nothing when the column is NULL.
        ''' </summary>
        Public Property LastExport As DateTime?
        Public Property ControlState As String

    End Class

End Namespace
