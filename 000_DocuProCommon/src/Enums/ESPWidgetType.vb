Namespace DocuProCommon.Enums

    ''' <summary>
    ''' Widgets of the e-recording statistics catalog; the value is Widgets.InternalKey (release
    ''' 2017.1 inserts Submission Type Comparison with key 7).
    ''' </summary>
    Public Enum ESPWidgetType
        SubmissionTypeComparison = 7
    End Enum

End Namespace
