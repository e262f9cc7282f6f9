Imports System.Collections.ObjectModel

' Stand-in for the imaging SDK's TiffTagCollection (Atalasoft.Imaging.Metadata).
Namespace Atalasoft.Imaging.Metadata

    ''' <summary>
    ''' The tags of one TIFF page, or the tags an encoder writes.
    ''' </summary>
    Public Class TiffTagCollection
        Inherits Collection(Of TiffTag)

        ''' <summary>
        ''' The tag with that number, or Nothing.
        ''' </summary>
        Public Function LookupTag(id As TiffTagID) As TiffTag
            Return Me.FirstOrDefault(Function(t) t.ID = id)
        End Function

    End Class

End Namespace
