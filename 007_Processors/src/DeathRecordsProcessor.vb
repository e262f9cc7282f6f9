' Turns every MaritalStatus enum value into a combo-box item. Each item pairs the value's integer
' with its description text.
Imports DocuProCommon.Core
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO.Lookups


Public Class DeathRecordsProcessor

#Region " Constructors "

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.InitMemberLogic)>
    Public Sub New()

    End Sub

#End Region

#Region " Public Methods "

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.InitMemberLogic)>
    Public Function GetMaritalStatusTypes() As List(Of StandardComboBoxItem)
        Dim oStatusItems As New List(Of StandardComboBoxItem)

        ' Get all Marital Statuses and convert to list of combobox items
        For Each mStatus As MaritalStatus In [Enum].GetValues(GetType(MaritalStatus))
            ' Enum.GetValues yields the values in ascending order of their underlying numbers. The
            ' integer key lets a selected item be cast back to MaritalStatus.
            oStatusItems.Add(New StandardComboBoxItem(CInt(mStatus), EnumHelpers.GetEnumDescription(mStatus)))
        Next

        Return oStatusItems

    End Function

#End Region

End Class
