' Stand-in for the CAD host's drawing sheets and views (SolidWorks.Interop.sldworks Sheet, View):
' a <Sheet Name Width Height> element of the drawing and its <View Name Document Configuration/> elements.
Namespace SolidWorks.Interop.sldworks

    Partial Public Interface ISheet
        Function GetName() As String
        Function GetProperties() As Object
    End Interface

    Partial Public Interface Sheet
        Inherits ISheet
    End Interface

    Partial Public Class SheetClass
        Implements Sheet

        Private ReadOnly _xml As XElement

        Friend Sub New(doc As DrawingDocClass, xml As XElement)
            _xml = xml
        End Sub

        Public Function GetName() As String Implements ISheet.GetName
            Return _xml.Attribute("Name").Value
        End Function

        ''' <summary>Paper size, template, scale 1:1, first angle, custom property view, width and height in metres (A4 landscape unless stated).</summary>
        Public Function GetProperties() As Object Implements ISheet.GetProperties
            Dim w = If(_xml.Attribute("Width") Is Nothing, 0.297, Val(_xml.Attribute("Width").Value))
            Dim h = If(_xml.Attribute("Height") Is Nothing, 0.21, Val(_xml.Attribute("Height").Value))
            ' Only PaperSize, Width and Height are read from the element; the other entries are
            ' constants here, whereas the host reports those of the actual sheet.
            Return New Double() {If(_xml.Attribute("PaperSize") Is Nothing, 12, Val(_xml.Attribute("PaperSize").Value)), 12, 1, 1, 1, w, h, 0}
        End Function

    End Class

    Partial Public Interface View
        ReadOnly Property Name As String
        ReadOnly Property ReferencedConfiguration As String
        ReadOnly Property ReferencedDocument As ModelDoc2
        Function GetNextView() As Object
        Function InsertBomTable4(UseAnchorPoint As Boolean, X As Double, Y As Double, AnchorType As Integer, BomType As Integer, Configuration As String, TableTemplate As String, Hidden As Boolean, IndentedNumberingType As Integer, DetailedCutList As Boolean) As BomTableAnnotation
    End Interface

    Partial Public Class ViewClass
        Implements View

        Private ReadOnly _doc As DrawingDocClass
        Private ReadOnly _xml As XElement

        Friend Sub New(doc As DrawingDocClass, xml As XElement)
            _doc = doc
            _xml = xml
        End Sub

        Public ReadOnly Property Name As String Implements View.Name
            Get
                Return _xml.Attribute("Name").Value
            End Get
        End Property

        Public ReadOnly Property ReferencedConfiguration As String Implements View.ReferencedConfiguration
            Get
                Return If(_xml.Attribute("Configuration")?.Value, "")
            End Get
        End Property

        Public ReadOnly Property ReferencedDocument As ModelDoc2 Implements View.ReferencedDocument
            Get
                Dim path = _xml.Attribute("Document")?.Value
                If String.IsNullOrEmpty(path) Then Return Nothing
                Return If(_doc.App.Find(path), If(IO.File.Exists(path), ModelDoc2Class.Load(_doc.App, path), Nothing))
            End Get
        End Property

        Public Function GetNextView() As Object Implements View.GetNextView
            Dim nextView = If(_xml.Name.LocalName = "Sheet", _xml.Elements("View").FirstOrDefault(), _xml.ElementsAfterSelf("View").FirstOrDefault())
            Return If(nextView Is Nothing, Nothing, New ViewClass(_doc, nextView))
        End Function

        ''' <summary>
        ''' X, Y, AnchorType, Hidden and the numbering options are ignored here, unlike the host,
        ''' which places the table at the given anchor point.
        ''' </summary>
        Public Function InsertBomTable4(UseAnchorPoint As Boolean, X As Double, Y As Double, AnchorType As Integer, BomType As Integer, Configuration As String, TableTemplate As String, Hidden As Boolean, IndentedNumberingType As Integer, DetailedCutList As Boolean) As BomTableAnnotation Implements View.InsertBomTable4
            Dim model = TryCast(ReferencedDocument, ModelDoc2Class)
            If model Is Nothing Then Return Nothing
            Return BomTableAnnotationClass.Insert(_doc, model, TableTemplate, BomType, Configuration)
        End Function

    End Class

End Namespace
