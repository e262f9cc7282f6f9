' Stand-in for the imaging SDK's TiffTag (Atalasoft.Imaging.Metadata).
Namespace Atalasoft.Imaging.Metadata

    ''' <summary>
    ''' One TIFF tag and its value: a number for a single SHORT or LONG, a Double for a single RATIONAL, a String
    ''' for ASCII, a Byte array for BYTE and UNDEFINED, else an array of the values.
    ''' </summary>
    Public Class TiffTag

        Public Sub New(id As TiffTagID, data As Object)
            Me.ID = id
            Me.Data = data
        End Sub

        Public ReadOnly Property ID As TiffTagID

        Public Property Data As Object

    End Class

End Namespace
