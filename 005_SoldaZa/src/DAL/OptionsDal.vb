' Reads and writes option rows through the DocuProDataContext entity model, matching on OptionKey
' and optionally narrowing by user and workstation. Each public method opens its own context on
' the connection string chosen at construction, so calls share nothing but that string. Lookups
' build one query and add the user and workstation filters only when the criteria supply them, so
' a blank filter matches rows of any user or workstation. AddOption and SetOption both pass the
' value through _StoredOptionValue, which encrypts it when the criteria carry a key.
Imports System.Data.Entity
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports SoldaZa.Data
Imports DocuProSecUtil

Namespace DAL
Public Class OptionsDal
    ''' <summary>
    ''' Set once by either constructor and used to open a fresh context in every method.
    ''' </summary>
    Private ReadOnly _connectionString As String

    <ExcludeFromCodeCoverage()>
    Public Sub New()
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage()>
    Public Sub New(ByVal connectionString As String)
        _connectionString = connectionString
    End Sub

    <ExcludeFromCodeCoverage()>
    Public Sub AddOption(ByVal criteria As OptionCriteria)
        Using ctx = New DocuProDataContext(_connectionString)
            Dim newOption = New OptionEntity

            ' With no UserId the entity property is left at its default rather than being set.
            If criteria.UserId.HasValue Then
                newOption.UserId = criteria.UserId.Value
            End If

            If Not String.IsNullOrWhiteSpace(criteria.WorkstationName) Then
                newOption.Workstation = criteria.WorkstationName
            End If

            newOption.OptionValue = _StoredOptionValue(criteria)

            newOption.OptionKey = criteria.OptionKey
            ' Add only marks the row for insertion; nothing reaches the database until
            ' SaveChanges.
            ctx.OptionEntities.Add(newOption)
            ctx.SaveChanges()
        End Using
    End Sub

    <ExcludeFromCodeCoverage()>
    Public Sub DeleteOptionsForDepartment(ByVal departmentId As Integer)
        Using ctx = New DocuProDataContext(_connectionString)
            ' The matching rows are loaded first because RemoveRange works on tracked entities,
            ' and all of them are deleted in the one SaveChanges call.
            Dim entitiesToRemove = (From optionEntity In ctx.OptionEntities
                                    Where optionEntity.DepartmentId = departmentId
                                    Select optionEntity).ToList()
            ctx.OptionEntities.RemoveRange(entitiesToRemove)
            ctx.SaveChanges()
        End Using
    End Sub

    ''' <summary>
    ''' Get the value of a specified option.
    ''' </summary>
    Public Function GetOptionValue(ByVal criteria As OptionCriteria) As String
        Using ctx = New DocuProDataContext(_connectionString)
            Dim query = (From foundOption In ctx.OptionEntities
                         Where foundOption.OptionKey = criteria.OptionKey
                         Select foundOption)

            ' A null UserId leaves the query unfiltered by user, so a lookup of key X with no user
            ' or workstation takes the first row with that key belonging to anyone.
            If criteria.UserId IsNot Nothing Then
                query = query.Where(Function(optionEntity) optionEntity.UserId = criteria.UserId.Value)
            End If

            If Not String.IsNullOrWhiteSpace(criteria.WorkstationName) Then
                query = query.Where(Function(optionEntity) optionEntity.Workstation = criteria.WorkstationName)
            End If

            ' FirstOrDefault tolerates several matching rows; with no OrderBy, which of them is
            ' returned is up to the database.
            Dim entity = query.FirstOrDefault()
            Dim returnValue = If(entity IsNot Nothing, entity.OptionValue, String.Empty)
            ' A missing row and a stored value of only whitespace both come back as an empty
            ' string, so callers cannot tell them apart.
            Return If(String.IsNullOrWhiteSpace(returnValue), String.Empty, returnValue)
        End Using
    End Function

    ''' <summary>
    ''' Determine whether an option exists.
    ''' </summary>
    Public Function DoesOptionExist(ByVal criteria As OptionCriteria) As Boolean
        Using ctx = New DocuProDataContext(_connectionString)
            Dim query = (From optionEntity In ctx.OptionEntities
                         Where optionEntity.OptionKey = criteria.OptionKey
                         Select optionEntity)

            If criteria.UserId IsNot Nothing Then
                query = query.Where(Function(optionEntity) optionEntity.UserId = criteria.UserId.Value)
            End If

            If Not String.IsNullOrWhiteSpace(criteria.WorkstationName) Then
                query = query.Where(Function(optionEntity) optionEntity.Workstation = criteria.WorkstationName)
            End If

            ' SingleOrDefault throws when more than one row matches, so an unfiltered lookup of a
            ' key stored for two users raises an exception instead of returning True.
            Dim entity = query.SingleOrDefault()
            Return entity IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' Sets the value of an option.  If the option is not already defined, nothing is changed.
    ''' </summary>
    Public Sub SetOption(ByVal criteria As OptionCriteria)
        Using ctx = New DocuProDataContext(_connectionString)
            Dim query = (From optionEntity In ctx.OptionEntities
                         Where optionEntity.OptionKey = criteria.OptionKey
                         Select optionEntity)

            If criteria.UserId IsNot Nothing Then
                query = query.Where(Function(optionEntity) optionEntity.UserId = criteria.UserId.Value)
            End If

            If Not String.IsNullOrWhiteSpace(criteria.WorkstationName) Then
                query = query.Where(Function(optionEntity) optionEntity.Workstation = criteria.WorkstationName)
            End If

            ' Uses the same single-match rule as DoesOptionExist; when no row matches, nothing is
            ' inserted and nothing is saved.
            Dim entity = query.SingleOrDefault()
            If entity IsNot Nothing Then
                ' The entity is tracked by this context, so assigning the property and calling
                ' SaveChanges issues an update.
                entity.OptionValue = _StoredOptionValue(criteria)
                ctx.SaveChanges()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The value as it is stored. When a key is given, the value is turned into UTF-8 bytes, then
    ''' Base64, then encrypted, so a reader must decrypt, Base64-decode and then UTF-8-decode, in
    ''' that order.
    ''' </summary>
    Private Shared Function _StoredOptionValue(ByVal criteria As OptionCriteria) As String
        ' A blank or whitespace-only key stores the value as plain text.
        If Not String.IsNullOrWhiteSpace(criteria.EncryptionKey) Then
            Dim toSave = System.Text.Encoding.UTF8.GetBytes(criteria.OptionValue)
            ' Base64 turns the UTF-8 bytes into plain ASCII before encryption; for example, "é"
            ' becomes the bytes C3 A9 and the text "w6k=".
            Dim dataAsBase64 = Convert.ToBase64String(toSave)
            Dim sec = New Security
            Return sec.Encrypt(dataAsBase64, criteria.EncryptionKey)
        End If
        ' Without a key, the criteria value is stored exactly as given.
        Return criteria.OptionValue
    End Function
End Class
End Namespace
