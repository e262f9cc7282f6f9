Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace DocuProCommon.Core

    ''' <summary>
    ''' Reads the display text that enum members carry in their Description attribute.
    ''' </summary>
    Public Module EnumHelpers

        ''' <summary>
        ''' The Description attribute text of the member, or the member name when it has none.
        ''' </summary>
        <Extension>
        Public Function GetEnumDescription(value As [Enum]) As String
            Dim name As String = value.ToString()
            Dim field = value.GetType().GetField(name)
            If field IsNot Nothing Then
                Dim attribute = CType(System.Attribute.GetCustomAttribute(field, GetType(DescriptionAttribute)), DescriptionAttribute)
                If attribute IsNot Nothing Then
                    Return attribute.Description
                End If
            End If
            Return name
        End Function

    End Module

End Namespace
