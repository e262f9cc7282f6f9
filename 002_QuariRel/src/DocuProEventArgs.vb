''' <summary>
''' Event arguments carrying one value.
''' </summary>
Public Class DocuProEventArgs(Of T)
    Inherits EventArgs

    Public ReadOnly Property Value As T

    Public Sub New(ByVal value As T)
        Me.Value = value
    End Sub
End Class
