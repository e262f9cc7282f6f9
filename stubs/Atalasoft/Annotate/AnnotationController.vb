Imports System.Drawing
Imports System.Globalization
Imports System.Text
Imports System.Xml

' Stand-in for the annotation SDK's AnnotationController (Atalasoft.Annotate.UI): the viewer's layers, and the
' reading of stored annotation data into a layer. Xmp: the XML packet (from "<x:xmpmeta" to its end) is read
' for elements RectangleData, TextData and HotSpotData (with Location "x,y", Size "w,h", Rotation, Fill a colour
' "#AARRGGBB" or "#RRGGBB", Text, CreationTime), or RectangleAnnotation, TextAnnotation and HotSpotAnnotation
' holding the same under Data, as DocumentProcessor reads the redactions. Wang: no reader stands in for the Wang
' format; the layer stays empty.
Namespace Atalasoft.Annotate.UI

    ''' <summary>
    ''' The annotation layers of a viewer.
    ''' </summary>
    Public Class AnnotationController

        Public ReadOnly Property Layers As New LayerCollection()

        Public Property CurrentLayer As LayerAnnotation

        ''' <summary>
        ''' Adds the annotations in the data (Byte array or String) to the layer.
        ''' </summary>
        Public Sub Load(data As Object, layer As LayerAnnotation, format As AnnotationDataFormat)
            If layer Is Nothing Then Throw New ArgumentNullException(NameOf(layer))
            If format <> AnnotationDataFormat.Xmp OrElse data Is Nothing Then Return
            Dim text As String = If(TypeOf data Is Byte(), Encoding.UTF8.GetString(DirectCast(data, Byte())), data.ToString())
            Dim start As Integer = text.IndexOf("<x:xmpmeta", StringComparison.OrdinalIgnoreCase)
            Dim finish As Integer = text.LastIndexOf("</x:xmpmeta>", StringComparison.OrdinalIgnoreCase)
            If start >= 0 AndAlso finish > start Then text = text.Substring(start, finish + 12 - start)
            Dim document As New XmlDocument()
            document.LoadXml(text.Trim(ChrW(0), ChrW(&HFEFF), " "c, ControlChars.Cr, ControlChars.Lf))
            For Each element As XmlElement In document.GetElementsByTagName("*")
                Dim annotation As AnnotationUI = _Create(element.LocalName)
                If annotation Is Nothing Then Continue For
                Dim values As XmlElement = If(TryCast(element.SelectSingleNode("*[local-name()='Data']"), XmlElement), element)
                _Fill(annotation, values)
                layer.Items.Add(annotation)
            Next
        End Sub

        Private Shared Function _Create(name As String) As AnnotationUI
            Select Case name
                Case "RectangleData", "RectangleAnnotation" : Return New RectangleAnnotation()
                Case "TextData", "TextAnnotation" : Return New TextAnnotation()
                Case "HotSpotData", "HotSpotAnnotation" : Return New HotSpotAnnotation()
                Case Else : Return Nothing
            End Select
        End Function

        Private Shared Sub _Fill(annotation As AnnotationUI, values As XmlElement)
            Dim location As Single() = _Numbers(_Child(values, "Location"))
            If location.Length >= 2 Then annotation.Location = New PointF(location(0), location(1))
            Dim size As Single() = _Numbers(_Child(values, "Size"))
            If size.Length >= 2 Then annotation.Size = New SizeF(size(0), size(1))
            Dim rotation As Single() = _Numbers(_Child(values, "Rotation"))
            If rotation.Length >= 1 Then annotation.Rotation = rotation(0)
            Dim created As String = _Child(values, "CreationTime")
            Dim creationTime As DateTime
            If created IsNot Nothing AndAlso DateTime.TryParse(created, CultureInfo.InvariantCulture, DateTimeStyles.None, creationTime) Then annotation.CreationTime = creationTime
            Dim fill As AnnotationBrush = _Brush(_Child(values, "Fill"))
            If TypeOf annotation Is RectangleAnnotation Then DirectCast(annotation, RectangleAnnotation).Fill = fill
            If TypeOf annotation Is TextAnnotation Then
                DirectCast(annotation, TextAnnotation).Fill = fill
                DirectCast(annotation, TextAnnotation).Text = _Child(values, "Text")
            End If
        End Sub

        Private Shared Function _Child(values As XmlElement, name As String) As String
            Dim node As XmlNode = values.SelectSingleNode($"*[local-name()='{name}']")
            Return If(node Is Nothing, Nothing, node.InnerText.Trim())
        End Function

        Private Shared Function _Numbers(text As String) As Single()
            If String.IsNullOrWhiteSpace(text) Then Return New Single() {}
            Return text.Split(","c).Select(Function(part) Single.Parse(part.Trim(), CultureInfo.InvariantCulture)).ToArray()
        End Function

        Private Shared Function _Brush(text As String) As AnnotationBrush
            If String.IsNullOrWhiteSpace(text) Then Return Nothing
            Dim hex As String = text.TrimStart("#"c)
            Dim argb As UInteger
            If (hex.Length = 6 OrElse hex.Length = 8) AndAlso UInteger.TryParse(hex, NumberStyles.HexNumber, CultureInfo.InvariantCulture, argb) Then
                If hex.Length = 6 Then argb = argb Or &HFF000000UI
                Return New AnnotationBrush(Color.FromArgb(BitConverter.ToInt32(BitConverter.GetBytes(argb), 0)))
            End If
            Dim named As Color = Color.FromName(text)
            Return New AnnotationBrush(Color.FromArgb(named.ToArgb()))
        End Function

    End Class

End Namespace
