Namespace DocuProCommon.Entities.ApexProducts

    ''' <summary>
    ''' A row of CountyWorkstationDetails in the products and customers database; CountyWorkstationDetailEntityMap maps it.
    ''' </summary>
    Public Class CountyWorkstationDetailEntity
        Public Property Id As Long
        Public Property CountyId As Integer
        Public Property WorkstationName As String
        Public Property WindowsUser As String
        Public Property OS As String
        Public Property Memory As String
        Public Property CPU As String
        Public Property IsInternetConnected As Boolean
        Public Property DPVersion As String
        Public Property FirstRunDateTime As DateTime
        Public Property LastRunDateTime As DateTime
        Public Property ScreenResolution As String
        Public Property CPUArchitechture As String
        Public Property ComputerDescription As String
        Public Property Domain As String
        Public Property MaxDotNet As String
        Public Property ShellVersion As String
    End Class

End Namespace
