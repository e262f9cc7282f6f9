Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the SourceReturnMethods table.
    ''' </summary>
    Public Class SourceReturnMethodsEntity

        Public Property SourceID As Integer
        Public Property ReturnMethodID As Integer

    End Class

End Namespace
