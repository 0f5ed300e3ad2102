' Stand-in for the CAD host's custom property manager (SolidWorks.Interop.sldworks CustomPropertyManager):
' the <Property Name Type Value/> elements of the document or of one of its configurations.
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.sldworks

    Partial Public Interface CustomPropertyManager
        Function [Set](FieldName As String, FieldValue As String) As Integer
        Function Add2(FieldName As String, FieldType As Integer, FieldValue As String) As Integer
        Function Add3(FieldName As String, FieldType As Integer, FieldValue As String, OverwriteExisting As Integer) As Integer
        Function Get4(FieldName As String, UseCached As Boolean, ByRef ValOut As String, ByRef ResolvedValOut As String) As Boolean
        Function GetAll(ByRef PropNames As Object, ByRef PropTypes As Object, ByRef PropValues As Object) As Integer
        Function Delete(FieldName As String) As Integer
        Function GetNames() As Object
        ReadOnly Property Count As Integer
    End Interface

    Partial Public Class CustomPropertyManagerClass
        Implements CustomPropertyManager

        Private ReadOnly _doc As ModelDoc2Class
        Private ReadOnly _owner As XElement

        Friend Sub New(doc As ModelDoc2Class, owner As XElement)
            _doc = doc
            _owner = owner
        End Sub

        Private Function Find(name As String) As XElement
            Return _owner.Elements("Property").FirstOrDefault(Function(p) String.Equals(p.Attribute("Name")?.Value, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Changes the value of an existing property (its type stays); 0 means done.</summary>
        Public Function [Set](FieldName As String, FieldValue As String) As Integer Implements CustomPropertyManager.Set
            Dim p = Find(FieldName)
            If p Is Nothing Then Return 1
            p.SetAttributeValue("Value", If(FieldValue, ""))
            _doc.Touch()
            Return 0
        End Function

        ''' <summary>Adds a new property; 1 when added, 0 when the name exists already.</summary>
        Public Function Add2(FieldName As String, FieldType As Integer, FieldValue As String) As Integer Implements CustomPropertyManager.Add2
            If String.IsNullOrEmpty(FieldName) OrElse Find(FieldName) IsNot Nothing Then Return 0
            _owner.Add(New XElement("Property", New XAttribute("Name", FieldName), New XAttribute("Type", FieldType), New XAttribute("Value", If(FieldValue, ""))))
            _doc.Touch()
            Return 1
        End Function

        Public Function Add3(FieldName As String, FieldType As Integer, FieldValue As String, OverwriteExisting As Integer) As Integer Implements CustomPropertyManager.Add3
            Dim p = Find(FieldName)
            If p IsNot Nothing AndAlso OverwriteExisting <> swCustomInfoAddResult_e.swCustomInfoAdd_AddedOrChanged Then
                p.SetAttributeValue("Value", If(FieldValue, ""))
                If OverwriteExisting = swCustomInfoAddResult_e.swCustomInfoAdd_DeleteAndAdd Then p.SetAttributeValue("Type", FieldType)
                _doc.Touch()
                Return 0
            End If
            Return If(Add2(FieldName, FieldType, FieldValue) = 1, 0, 1)
        End Function

        ''' <summary>The stored text and its evaluated form ($PRP:"name" is replaced by that property's value).</summary>
        Public Function Get4(FieldName As String, UseCached As Boolean, ByRef ValOut As String, ByRef ResolvedValOut As String) As Boolean Implements CustomPropertyManager.Get4
            Dim p = Find(FieldName)
            If p Is Nothing Then
                ValOut = "" : ResolvedValOut = ""
                Return False
            End If
            ValOut = p.Attribute("Value").Value
            ' UseCached has no effect here, since every call evaluates the value anew. Only
            ' $PRP:"name" references are replaced: first from this owner's properties, then from
            ' the document's. A reference to a missing property, or to the property itself,
            ' becomes empty. The host also evaluates other linked values, such as SW- properties.
            ResolvedValOut = Text.RegularExpressions.Regex.Replace(ValOut, "\$PRP:""([^""]*)""",
                Function(m)
                    Dim r = If(Find(m.Groups(1).Value), New CustomPropertyManagerClass(_doc, _doc.Xml).Find(m.Groups(1).Value))
                    Return If(r Is Nothing OrElse r Is p, "", r.Attribute("Value").Value)
                End Function)
            Return True
        End Function

        Public Function GetAll(ByRef PropNames As Object, ByRef PropTypes As Object, ByRef PropValues As Object) As Integer Implements CustomPropertyManager.GetAll
            Dim props = _owner.Elements("Property").ToArray()
            PropNames = props.Select(Function(p) p.Attribute("Name").Value).ToArray()
            PropTypes = props.Select(Function(p) CType(CInt(Val(p.Attribute("Type")?.Value)), swCustomInfoType_e)).ToArray()
            PropValues = props.Select(Function(p) CObj(p.Attribute("Value").Value)).ToArray()
            Return props.Length
        End Function

        ''' <summary>0 when deleted, 1 when there is no such property.</summary>
        Public Function Delete(FieldName As String) As Integer Implements CustomPropertyManager.Delete
            Dim p = Find(FieldName)
            If p Is Nothing Then Return 1
            p.Remove()
            _doc.Touch()
            Return 0
        End Function

        Public Function GetNames() As Object Implements CustomPropertyManager.GetNames
            Dim names = _owner.Elements("Property").Select(Function(p) p.Attribute("Name").Value).ToArray()
            Return If(names.Length = 0, Nothing, names)
        End Function

        Public ReadOnly Property Count As Integer Implements CustomPropertyManager.Count
            Get
                Return _owner.Elements("Property").Count()
            End Get
        End Property

    End Class

End Namespace
