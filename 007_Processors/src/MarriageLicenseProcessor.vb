' Gives callers marriage-license lookups and settings updates by passing each call to one
' data-access object created in the constructor. Every method except GetMarriageStateFromString is
' a one-line pass-through. Their results, Nothing returns and exceptions come straight from the
' data layer. GetMarriageStateFromString is the only logic here: it turns a state name into the
' MarriageStates value that GetMarriageFieldsForState takes. No call order is needed, since the
' object is ready once it is constructed.
#Region " Option Statements "

Option Explicit On
Option Infer Off
Option Strict On

#End Region

#Region " Imports "

Imports DocuProCommon
Imports DocuProCommon.Core
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities
Imports DocuProCommon.Criteria

#End Region

Public Class MarriageLicenseProcessor

#Region " Private Members "

    ''' <summary>
    ''' Set once in whichever constructor runs and never replaced, so every call on one processor
    ''' goes through the same data-access instance and the same connection settings.
    ''' </summary>
    Private ReadOnly _marriageLicenseDal As SoldaZa.DAL.MarriageLicenseDal

#End Region

#Region " Constructors "

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustConstructor)>
    Public Sub New()

        ' Uses the data layer's parameterless constructor, which leaves the choice of connection
        ' to the data layer.
        _marriageLicenseDal = New SoldaZa.DAL.MarriageLicenseDal()

    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustConstructor)>
    Public Sub New(connectionString As String)

        ' The connection string is handed over unchanged, with no check here for Nothing or empty
        ' text.
        _marriageLicenseDal = New SoldaZa.DAL.MarriageLicenseDal(connectionString)

    End Sub

#End Region

#Region " Methods "

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Function GetGenderEntities() As List(Of MarriageGenderEntity)
        Return _marriageLicenseDal.GetGenderEntities()
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Function GetMarriageEndReasonEntity(criteria As MarriageEndReasonCriteria) As MarriageEndReasonEntity
        Return _marriageLicenseDal.GetMarriageEndReasonEntity(criteria)
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Function GetMarriageFieldsForState(marriageState As Enums.MarriageStates, context As Enums.FieldValidationContexts) As List(Of MarriageStateFieldEntity)
        Return _marriageLicenseDal.GetMarriageFieldsForState(marriageState, context)
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Function GetMarriageFieldTypes() As List(Of MarriageFieldTypeEntity)
        Return _marriageLicenseDal.GetMarriageFieldTypes()
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Function GetMarriageRaceEntity(criteria As MarriageRaceCriteria) As MarriageRaceEntity
        Return _marriageLicenseDal.GetMarriageRaceEntity(criteria)
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Function GetMarriageStateEntity(criteria As StateCriteria) As MarriageStateEntity
        Return _marriageLicenseDal.GetMarriageStateEntity(criteria)
    End Function

    ''' <summary>
    ''' Compares the input with the names of seven MarriageStates members, using ordinal,
    ''' case-insensitive matching, so "utah", "Utah" and "UTAH" all give MarriageStates.Utah.
    ''' Surrounding spaces are not trimmed, so " Utah" matches nothing. When no branch matches, the
    ''' function falls off the end and returns the enum's default value of zero rather than raising
    ''' an error. The accepted text comes from each member's ToString, so renaming a member changes
    ''' what is accepted. stateString must not be Nothing, because Equals is called on it.
    ''' </summary>
    Public Function GetMarriageStateFromString(stateString As String) As Enums.MarriageStates

        If stateString.Equals(Enums.MarriageStates.Utah.ToString(), StringComparison.OrdinalIgnoreCase) Then

            Return Enums.MarriageStates.Utah

        ElseIf stateString.Equals(Enums.MarriageStates.Arizona.ToString(), StringComparison.OrdinalIgnoreCase) Then

            Return Enums.MarriageStates.Arizona

        ElseIf stateString.Equals(Enums.MarriageStates.Oklahoma.ToString(), StringComparison.OrdinalIgnoreCase) Then

            Return Enums.MarriageStates.Oklahoma

        ElseIf stateString.Equals(Enums.MarriageStates.Indiana.ToString(), StringComparison.OrdinalIgnoreCase) Then

            Return Enums.MarriageStates.Indiana

        ElseIf stateString.Equals(Enums.MarriageStates.Nebraska.ToString(), StringComparison.OrdinalIgnoreCase) Then

            Return Enums.MarriageStates.Nebraska

        ElseIf stateString.Equals(Enums.MarriageStates.Virginia.ToString(), StringComparison.OrdinalIgnoreCase) Then

            Return Enums.MarriageStates.Virginia

        ElseIf stateString.Equals(Enums.MarriageStates.Wyoming.ToString(), StringComparison.OrdinalIgnoreCase) Then

            Return Enums.MarriageStates.Wyoming

        End If

    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Function GetRaces(ByVal onlyRacesWithExportValue As Boolean, ByVal includeInactive As Boolean) As List(Of MarriageRaceEntity)
        Return _marriageLicenseDal.GetRaces(onlyRacesWithExportValue, includeInactive)
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Function GetRaceExportValue(ByVal raceID As Integer) As String
        ' The data layer returns a wrapper, and its Value is converted to a string here with CStr,
        ' not in the data layer.
        Return CStr(_marriageLicenseDal.GetRaceExportValue(raceID).Value)
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Function IsLicenseNumberUsed(licenseNumberToCheck As String, licenseIdToIgnore As Integer) As Boolean

        ' Both arguments are passed on unchanged. The uniqueness rule, including how
        ' licenseIdToIgnore is applied, lives entirely in the data layer.
        Return _marriageLicenseDal.IsLicenseNumberUsed(licenseNumberToCheck, licenseIdToIgnore)

    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Function IsMasterControlNumberUsed(masterControlNumber As String) As Boolean

        Return _marriageLicenseDal.IsMasterControlNumberUsed(masterControlNumber)

    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Sub UpdateMarriageLicenseSettings(marriageStateFieldEntities As List(Of MarriageStateFieldEntity))
        ' The whole list goes to the data layer in one call, with no filtering or validation here.
        _marriageLicenseDal.UpdateMarriageLicenseSettings(marriageStateFieldEntities)
    End Sub

#End Region

End Class
