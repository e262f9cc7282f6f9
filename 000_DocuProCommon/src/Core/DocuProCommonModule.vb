Imports Microsoft.Practices.Prism.Events

Namespace DocuProCommon.Core

    ''' <summary>
    ''' Holds what the whole program shares in one process: the event aggregator and text helpers.
    ''' </summary>
    Public Module DocuProCommonModule

        Private ReadOnly _docuProEventAggregator As IEventAggregator = New EventAggregator()

        ''' <summary>
        ''' The one event aggregator of the process, through which progress and cancel events travel.
        ''' </summary>
        Public ReadOnly Property DocuProEventAggregator As IEventAggregator
            Get
                Return _docuProEventAggregator
            End Get
        End Property

        ''' <summary>
        ''' Joins the non-blank name parts with single spaces: "John", "", "Smith", "Jr" gives "John Smith Jr".
        ''' </summary>
        Public Function FormatName(firstName As String, middleName As String, lastName As String, suffix As String) As String
            Return String.Join(" ", {firstName, middleName, lastName, suffix}.Where(Function(part) Not String.IsNullOrWhiteSpace(part)).Select(Function(part) part.Trim()))
        End Function

        ''' <summary>
        ''' Writes a ten-digit number as (999) 999-9999 and a seven-digit one as 999-9999; other text is returned as it is.
        ''' </summary>
        Public Function FormatPhoneNumber(phoneNumber As String) As String
            Dim digits As New String(phoneNumber.Where(Function(character) Char.IsDigit(character)).ToArray())
            If digits.Length = 10 Then
                Return $"({digits.Substring(0, 3)}) {digits.Substring(3, 3)}-{digits.Substring(6)}"
            ElseIf digits.Length = 7 Then
                Return $"{digits.Substring(0, 3)}-{digits.Substring(3)}"
            End If
            Return phoneNumber
        End Function

    End Module

End Namespace
