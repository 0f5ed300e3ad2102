' Stand-in for the CAD host's drawing document (SolidWorks.Interop.sldworks DrawingDoc):
' its sheets are the document's <Sheet> elements, the views their <View> elements.
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.sldworks

    Partial Public Interface DrawingDoc
        Inherits DocEvents
        Function GetSheetNames() As Object
        Function GetSheetCount() As Integer
        Function ActivateSheet(Name As String) As Boolean
        Function GetCurrentSheet() As Object
        ReadOnly Property Sheet(Name As String) As Sheet
        Function GetFirstView() As Object
    End Interface

    Partial Public Class DrawingDocClass
        Inherits ModelDoc2Class
        Implements DrawingDoc

        Friend Sub New(app As SldWorksClass, xml As XElement, path As String)
            MyBase.New(app, xml, path)
        End Sub

        Public Overrides Function [GetType]() As Integer
            Return swDocumentTypes_e.swDocDRAWING
        End Function

        Private Function SheetElement(name As String) As XElement
            Return Xml.Elements("Sheet").FirstOrDefault(Function(s) String.Equals(s.Attribute("Name")?.Value, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Private Function CurrentSheetElement() As XElement
            Return If(SheetElement(Xml.Attribute("ActiveSheet")?.Value), Xml.Elements("Sheet").FirstOrDefault())
        End Function

        Public Function GetSheetNames() As Object Implements DrawingDoc.GetSheetNames
            Return Xml.Elements("Sheet").Select(Function(s) s.Attribute("Name").Value).ToArray()
        End Function

        Public Function GetSheetCount() As Integer Implements DrawingDoc.GetSheetCount
            Return Xml.Elements("Sheet").Count()
        End Function

        Public Function ActivateSheet(Name As String) As Boolean Implements DrawingDoc.ActivateSheet
            If SheetElement(Name) Is Nothing Then Return False
            Xml.SetAttributeValue("ActiveSheet", Name)
            Return True
        End Function

        Public Function GetCurrentSheet() As Object Implements DrawingDoc.GetCurrentSheet
            Dim s = CurrentSheetElement()
            Return If(s Is Nothing, Nothing, New SheetClass(Me, s))
        End Function

        Public ReadOnly Property Sheet(Name As String) As Sheet Implements DrawingDoc.Sheet
            Get
                Dim s = SheetElement(Name)
                Return If(s Is Nothing, Nothing, New SheetClass(Me, s))
            End Get
        End Property

        ''' <summary>As in the host, the first view is the current sheet itself; GetNextView walks its views.</summary>
        Public Function GetFirstView() As Object Implements DrawingDoc.GetFirstView
            Dim s = CurrentSheetElement()
            Return If(s Is Nothing, Nothing, New ViewClass(Me, s))
        End Function

    End Class

End Namespace
