Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports DocuProCommon.Enums

Namespace DocuProCommon.Core.Imaging

    ''' <summary>
    ''' One annotation of a TIFF page as the annotation extract reports it.
    ''' </summary>
    Public Class Annotation

        Public Property File As FileInfo

        Public Property Page As Integer

        Public Property AnnotationLocation As PointF

        Public Property AnnotationSize As SizeF

        Public Property CreationDate As String

        Public Property CreationTime As String

        Public Property IsTextAnnotation As Boolean

        ''' <summary>
        ''' The report line: FullImagePath|FileName|PageNum|AnnoX|AnnoY|AnnoW|AnnoH|Date|Timestamp|AnnotationType|AnnotationText|Font|Size|Style
        ''' (text, font, size and style stay empty for a redaction).
        ''' </summary>
        Public Overloads Function ToString(outputFormat As AnnotationExtractOutputFormats) As String
            Dim invariant As CultureInfo = CultureInfo.InvariantCulture
            Return String.Join("|", {File.FullName, File.Name, Page.ToString(invariant),
                                     AnnotationLocation.X.ToString(invariant), AnnotationLocation.Y.ToString(invariant),
                                     AnnotationSize.Width.ToString(invariant), AnnotationSize.Height.ToString(invariant),
                                     CreationDate, CreationTime, If(IsTextAnnotation, "Text", "Redaction"), "", "", "", ""})
        End Function

    End Class

End Namespace
