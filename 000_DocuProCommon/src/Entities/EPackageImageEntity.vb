' Holds one image of an e-package document, identified by package id, document sequence and image
' type, with its bytes inline.
Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ePackageImages table.
    ''' </summary>
    Public Class EPackageImageEntity

        Public Property Id As Integer
        Public Property EPackageId As Integer
        Public Property DocumentSequence As Integer
        Public Property ImageType As Integer
        ''' <summary>
        ''' An array reference; assigning it shares the same bytes rather than copying them.
        ''' </summary>
        Public Property Image As Byte()
        Public Property PackageAnnotationsLoaded As Boolean?
        Public Property UserAddedPages As String

    End Class

End Namespace
