Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports Atalasoft.Imaging
Imports Atalasoft.Imaging.Codec
Imports Atalasoft.Imaging.WinControls

' Stand-in for the annotation SDK's AnnotateViewer (Atalasoft.Annotate.UI, a WinForms control there): no
' window, only what the files call: the pages (Images, Image), the annotation layers, Burn and Save.
Namespace Atalasoft.Annotate.UI

    ''' <summary>
    ''' Pages with annotation layers, burned and saved without a window.
    ''' </summary>
    Public Class AnnotateViewer
        Implements IDisposable

        Public ReadOnly Property Annotations As New AnnotationController()

        Public ReadOnly Property Images As New ImageCollection()

        ''' <summary>
        ''' The page Burn draws on.
        ''' </summary>
        Public Property Image As AtalaImage

        Public Property MultipageAnnotateMode As Boolean

        ''' <summary>
        ''' Draws the current layer's annotations into the current page.
        ''' </summary>
        Public Sub Burn()
            If Image Is Nothing OrElse Annotations.CurrentLayer Is Nothing Then Return
            Using graphics As Graphics = Graphics.FromImage(Image.Bitmap)
                For Each annotation As AnnotationUI In Annotations.CurrentLayer.Items
                    Using matrix As New Matrix()
                        matrix.RotateAt(annotation.Rotation, annotation.Location)
                        graphics.Transform = matrix
                        annotation.Burn(graphics)
                        graphics.ResetTransform()
                    End Using
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Writes the pages, in order, to the file with the encoder.
        ''' </summary>
        Public Sub Save(fileName As String, encoder As TiffEncoder)
            Using stream As New FileStream(fileName, FileMode.Create)
                encoder._Write(stream, Images.ToList())
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
