' Stand-in for the CAD host's document extension (SolidWorks.Interop.sldworks ModelDocExtension).
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.sldworks

    Partial Public Interface ModelDocExtension
        ReadOnly Property CustomPropertyManager(ConfigName As String) As CustomPropertyManager
        Function SaveAs(Name As String, Version As Integer, Options As Integer, ExportData As Object, ByRef Errors As Integer, ByRef Warnings As Integer) As Boolean
        Function SelectByID2(Name As String, Type As String, X As Double, Y As Double, Z As Double, Append As Boolean, Mark As Integer, Callout As Object, SelectOption As Integer) As Boolean
        Function InsertBomTable3(TemplateName As String, X As Double, Y As Double, BomType As Integer, Configuration As String, Hidden As Boolean, IndentedNumberingType As Integer, DetailedCutList As Boolean) As BomTableAnnotation
        Function DeleteSelection2(Options As Integer) As Boolean
        Function CreateMassProperty() As Object
        Function GetWhatsWrongCount() As Integer
        Function GetWhatsWrong(ByRef Features As Object, ByRef ErrorCodes As Object, ByRef Warnings As Object) As Boolean
    End Interface

    Partial Public Class ModelDocExtensionClass
        Implements ModelDocExtension

        Private ReadOnly _doc As ModelDoc2Class

        Friend Sub New(doc As ModelDoc2Class)
            _doc = doc
        End Sub

        ''' <summary>"" gives the file's own properties, a configuration name that configuration's; an unknown name gives Nothing.</summary>
        Public ReadOnly Property CustomPropertyManager(ConfigName As String) As CustomPropertyManager Implements ModelDocExtension.CustomPropertyManager
            Get
                If String.IsNullOrEmpty(ConfigName) Then Return New CustomPropertyManagerClass(_doc, _doc.Xml)
                Dim c = _doc.ConfigElement(ConfigName)
                Return If(c Is Nothing, Nothing, New CustomPropertyManagerClass(_doc, c))
            End Get
        End Property

        ''' <summary>
        ''' Version and ExportData are ignored here.
        ''' </summary>
        Public Function SaveAs(Name As String, Version As Integer, Options As Integer, ExportData As Object, ByRef Errors As Integer, ByRef Warnings As Integer) As Boolean Implements ModelDocExtension.SaveAs
            Warnings = 0
            If String.IsNullOrEmpty(Name) Then
                Errors = swFileSaveError_e.swFileNameEmpty
                Return False
            End If
            Return _doc.SaveAs(Name, Options, Errors)
        End Function

        ''' <summary>Selects a component ("Part1-1@Assem1") or a BOM table by its name.</summary>
        Public Function SelectByID2(Name As String, Type As String, X As Double, Y As Double, Z As Double, Append As Boolean, Mark As Integer, Callout As Object, SelectOption As Integer) As Boolean Implements ModelDocExtension.SelectByID2
            ' X, Y, Z, Callout and SelectOption are ignored here, and the only things found by
            ' name are assembly components and BOM tables. The host can select any entity type, by
            ' name or by position.
            If Not Append Then _doc.Selection.Items.Clear()
            Dim shortName = If(Name, "").Split("@"c)(0)
            Dim asm = TryCast(_doc, AssemblyDocClass)
            If asm IsNot Nothing AndAlso String.Equals(Type, "COMPONENT", StringComparison.OrdinalIgnoreCase) Then
                Dim e = asm.ComponentElements(False).FirstOrDefault(Function(c) String.Equals(c.Attribute("Name")?.Value, shortName, StringComparison.OrdinalIgnoreCase))
                If e Is Nothing Then Return False
                _doc.Selection.Items.Add((CObj(New Component2Class(asm, e)), CInt(swSelectType_e.swSelCOMPONENTS), Mark))
                Return True
            End If
            Dim table = _doc.Tables.FirstOrDefault(Function(t) String.Equals(t.Name, shortName, StringComparison.OrdinalIgnoreCase))
            If table Is Nothing Then Return False
            _doc.Selection.Items.Add((CObj(table), CInt(swSelectType_e.swSelANNOTATIONTABLES), Mark))
            Return True
        End Function

        ''' <summary>
        ''' Only the template, BOM type and configuration are passed on. The position and the other
        ''' options are ignored, unlike the host, which places the table at X, Y.
        ''' </summary>
        Public Function InsertBomTable3(TemplateName As String, X As Double, Y As Double, BomType As Integer, Configuration As String, Hidden As Boolean, IndentedNumberingType As Integer, DetailedCutList As Boolean) As BomTableAnnotation Implements ModelDocExtension.InsertBomTable3
            Return BomTableAnnotationClass.Insert(_doc, _doc, TemplateName, BomType, Configuration)
        End Function

        ''' <summary>Deletes the selected BOM tables (the only selectable things that can be deleted here).</summary>
        Public Function DeleteSelection2(Options As Integer) As Boolean Implements ModelDocExtension.DeleteSelection2
            Dim deleted = False
            For Each item In _doc.Selection.Items.ToArray()
                Dim feat = TryCast(item.Obj, FeatureClass)
                Dim table = If(TryCast(item.Obj, BomTableAnnotationClass), feat?.Table)
                If table IsNot Nothing Then deleted = _doc.Tables.Remove(table) Or deleted
            Next
            _doc.Selection.Items.Clear()
            Return deleted
        End Function

        Public Function CreateMassProperty() As Object Implements ModelDocExtension.CreateMassProperty
            If _doc.GetType() = swDocumentTypes_e.swDocDRAWING Then Return Nothing
            Return New MassPropertyClass(_doc)
        End Function

        Private Function Faulty() As XElement()
            Return _doc.Xml.Descendants("Feature").Where(Function(f) f.Attribute("Error") IsNot Nothing).ToArray()
        End Function

        Public Function GetWhatsWrongCount() As Integer Implements ModelDocExtension.GetWhatsWrongCount
            Return Faulty().Length
        End Function

        Public Function GetWhatsWrong(ByRef Features As Object, ByRef ErrorCodes As Object, ByRef Warnings As Object) As Boolean Implements ModelDocExtension.GetWhatsWrong
            Dim f = Faulty()
            Features = f.Select(Function(e) CObj(New FeatureClass(_doc, e))).ToArray()
            ErrorCodes = f.Select(Function(e) CInt(Val(e.Attribute("Error").Value))).ToArray()
            Warnings = f.Select(Function(e) e.Attribute("Warning")?.Value = "true").ToArray()
            Return f.Length > 0
        End Function

    End Class

End Namespace
