Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Holidays table.
    ''' </summary>
    Public Class HolidayEntity

        Public Property HolidayId As Integer
        Public Property Name As String
        Public Property Month As Integer?
        Public Property Day As Integer?
        Public Property Week As Integer?
        Public Property DayOfWeek As Integer?

    End Class

End Namespace
