' Reads and updates per-form field settings: GetFieldOptions returns a form's fields in sort
' order, and SaveFieldOptions writes back only the tab-stop flag of fields that already exist,
' matched by field id. Each method uses its own context, so options read earlier are plain objects
' untracked by the save.
Imports SoldaZa.Data
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO

Namespace DAL
Public Class FieldOptionDal
    Private ReadOnly _connectionString As String


    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Other)>
    Public Sub New()
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Other)>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
    End Sub

    Public Function GetFieldOptions(formID As Integer) As List(Of FieldOption)
        Using context As DocuProDataContext = New DocuProDataContext(_connectionString)
            ' SortOrder drives the ordering but is not copied into the results; a form with no
            ' rows gives an empty list.
            Return (
                From fieldOptionEntity In context.FieldOptionEntities
                Where fieldOptionEntity.FormID = formID
                Order By fieldOptionEntity.SortOrder
                Select New FieldOption With
                    {
                        .FieldID = fieldOptionEntity.FieldID,
                        .FormID = fieldOptionEntity.FormID,
                        .FieldName = fieldOptionEntity.FieldName,
                        .TabStop = fieldOptionEntity.TabStop
                    }).
                ToList()

        End Using
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Database)>
    Public Sub SaveFieldOptions(options As List(Of FieldOption))
        Using context As DocuProDataContext = New DocuProDataContext(_connectionString)
            For Each item In options
                Dim currentOption As FieldOption = item
                ' SingleOrDefault gives Nothing when no row has this field id and throws if more
                ' than one does.
                Dim existingEntity = (
                From fieldOptionEntity In context.FieldOptionEntities
                Where fieldOptionEntity.FieldID = currentOption.FieldID
                Select fieldOptionEntity).SingleOrDefault()

                ' Options whose field id has no row are skipped, never inserted.
                If (existingEntity Is Nothing) Then
                    Continue For
                End If
                existingEntity.TabStop = item.TabStop
                ' Saving inside the loop commits each option separately, so if a later one throws,
                ' earlier ones stay saved.
                context.SaveChanges()
            Next
        End Using
    End Sub
End Class
End Namespace
