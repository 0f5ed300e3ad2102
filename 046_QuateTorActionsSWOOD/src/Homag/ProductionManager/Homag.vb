' Maps an XML document format onto five classes and reads and writes it as files or strings, using
' the .NET XmlSerializer. A project holds a list of order elements, and each order holds lists of
' param, image and entity. An entity holds the same three lists as an order, including further
' entities, so entity trees can nest to any depth, while an image holds only params. Each of the
' five classes carries its own cached serializer and the same set of Serialize, Deserialize, Save
' and Load overloads, so any of them can be the root of a document of its own. Save turns the
' object into a string with Serialize and then writes that string; Load reads the whole file into
' a string and then hands it to Deserialize.
Imports System.Xml.Serialization

Namespace Homag.ProductionManager

''' <summary>
''' Root of the document, holding a list of orders; for example a project with one empty order
''' serializes as a project element containing an orders element containing one order element, all
''' in the data-contract namespace given in the attributes.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/HomagGroup.ProductionManager.Core.Logic.Import"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/HomagGroup.ProductionManager.Core.Logic.Import", IsNullable:=true)>  _
Public Class project
    
    ''' <summary>
    ''' Backing list for orders; the constructor sets it to an empty list, and the setter may
    ''' replace it with Nothing.
    ''' </summary>
    Private ordersField As System.Collections.Generic.List(Of order)
    
    ''' <summary>
    ''' IsNullable makes a Nothing list come out as an orders element marked xsi:nil instead of
    ''' being left out; an empty list comes out as an empty orders element.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true)>  _
    Public Property orders() As System.Collections.Generic.List(Of order)
        Get
            Return Me.ordersField
        End Get
        Set
            Me.ordersField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Starts with an empty list, so callers can add orders at once without checking for Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.ordersField = New System.Collections.Generic.List(Of order)
    End Sub
    
    
    ''' <summary>
    ''' Shared per class, so all project instances use one serializer object, built on first use.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            ' Builds the XmlSerializer for project only once, because making one inspects the
            ' whole type graph (project, order, entity, param, image) and is costly; later calls
            ' reuse it.
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(project))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Writes this object to an in-memory XML byte stream in the given encoding, then decodes that
    ''' stream back into a .NET string.
    ''' </summary>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream
            Dim xmlWriterSettings As New System.Xml.XmlWriterSettings
            ' The writer also puts this encoding's name into the XML declaration, so the text that
            ' Save later writes names the encoding the file is written in.
            xmlWriterSettings.Encoding = encoding
            Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, xmlWriterSettings)
            Serializer.Serialize(xmlWriter, Me)
            ' The serializer leaves the stream position at the end, so it must be rewound, or
            ' ReadToEnd would return an empty string.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            ' Built with no encoding given, the reader works out the encoding from the byte order
            ' mark the writer emitted, and it falls back to UTF-8 otherwise.
            sr = New System.IO.StreamReader(ms)
            Return sr.ReadToEnd
        Finally
            ' Runs on success and on failure alike, so the reader and memory stream are released
            ' even when serialization throws.
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
            If (Not (ms) Is Nothing) Then
                ms.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same as the overload above, with UTF-8 chosen as the encoding.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Wraps the throwing Deserialize: any exception is caught and handed back through the
    ''' exception argument, and the result is False, so callers can test a Boolean instead of
    ''' catching.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As project, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        ' Both out values are cleared first, so after a failure obj is Nothing rather than
        ' whatever the caller passed in.
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    ''' <summary>
    ''' Same as the overload above, for callers who do not need the exception; a failure shows only
    ''' as False and obj left as Nothing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As project) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Parses an XML string into a new project; it throws if xml is Nothing or the text does not
    ''' match the expected root element and namespace.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As project
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            ' Because the reader gets text rather than bytes, the encoding named in the XML
            ' declaration does not change how the string is read; the cast is needed because
            ' Deserialize returns Object.
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),project)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    ''' <summary>
    ''' Saves through the throwing overload and turns any exception into False plus the exception
    ''' argument; on success exception stays Nothing.
    ''' </summary>
    Public Overridable Function Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            Save(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    ''' <summary>
    ''' UTF-8 default for the Boolean form of Save.
    ''' </summary>
    Public Overridable Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Save(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' UTF-8 default for the throwing form of Save.
    ''' </summary>
    Public Overridable Sub Save(ByVal fileName As String)
        Save(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serializes this object and writes the XML text to fileName in the given encoding, replacing
    ''' any file that is already there.
    ''' </summary>
    Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            ' The XML is built before the file is opened, so if serialization throws, an existing
            ' file at fileName is not touched.
            Dim xml As String = Serialize(encoding)
            ' False for append means the file is created or truncated; the same encoding is used
            ' for the bytes as was named in the XML declaration, so the two agree.
            sw = New System.IO.StreamWriter(fileName, false, encoding)
            ' WriteLine adds a line break after the XML, so the file ends with one newline more
            ' than the string Serialize returns.
            sw.WriteLine(xml)
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads through the throwing overload; a missing file, a read error or bad XML all come back
    ''' as False, obj Nothing and the exception set.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As project, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Load(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    ''' <summary>
    ''' UTF-8 default for the Boolean form of Load that reports the exception.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String, ByRef obj As project, ByRef exception As System.Exception) As Boolean
        Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' Boolean form of Load that drops the exception; only the False result tells the caller it
    ''' failed.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String, ByRef obj As project) As Boolean
        Dim exception As System.Exception = Nothing
        Return Load(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' UTF-8 default for the throwing form of Load.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String) As project
        Return Load(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the whole file into a string with the given encoding and parses it with Deserialize,
    ''' so the file is closed before parsing starts.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As project
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            ' FileMode.Open requires the file to exist and throws FileNotFoundException otherwise;
            ' the file is opened only for reading.
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' A byte order mark in the file takes precedence over the encoding argument when the
            ' reader decodes it.
            sr = New System.IO.StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            fs.Close
            ' Parse errors are thrown from here after both streams are already closed, so a bad
            ' file is not held open.
            Return Deserialize(xml)
        Finally
            If (Not (fs) Is Nothing) Then
                fs.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
End Class

''' <summary>
''' One order within a project, carrying its own name-value params, its images and its top-level
''' entities; it can also be saved or loaded on its own as a document whose root element is order.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/HomagGroup.ProductionManager.Core.Logic.Import"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/HomagGroup.ProductionManager.Core.Logic.Import", IsNullable:=true)>  _
Public Class order
    
    ''' <summary>
    ''' Params of the order itself, written as a properties element holding one param element per
    ''' item.
    ''' </summary>
    Private propertiesField As System.Collections.Generic.List(Of param)
    
    Private imagesField As System.Collections.Generic.List(Of image)
    
    ''' <summary>
    ''' Top-level entities of the order; each entity can hold further entities in turn.
    ''' </summary>
    Private entitiesField As System.Collections.Generic.List(Of entity)
    
    <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true)>  _
    Public Property properties() As System.Collections.Generic.List(Of param)
        Get
            Return Me.propertiesField
        End Get
        Set
            Me.propertiesField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true)>  _
    Public Property images() As System.Collections.Generic.List(Of image)
        Get
            Return Me.imagesField
        End Get
        Set
            Me.imagesField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true)>  _
    Public Property entities() As System.Collections.Generic.List(Of entity)
        Get
            Return Me.entitiesField
        End Get
        Set
            Me.entitiesField = value
        End Set
    End Property
    
    ''' <summary>
    ''' All three lists start empty rather than Nothing, so code that builds an order can add to any
    ''' of them at once.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.entitiesField = New System.Collections.Generic.List(Of entity)
        Me.imagesField = New System.Collections.Generic.List(Of image)
        Me.propertiesField = New System.Collections.Generic.List(Of param)
    End Sub
    
    
    ''' <summary>
    ''' Separate from the serializer in project, since each class keeps its own shared instance,
    ''' created on the first call that needs it.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(order))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Same path as in project: serialize to a memory stream in the given encoding, rewind it, and
    ''' read it back as a string.
    ''' </summary>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream
            Dim xmlWriterSettings As New System.Xml.XmlWriterSettings
            xmlWriterSettings.Encoding = encoding
            Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, xmlWriterSettings)
            Serializer.Serialize(xmlWriter, Me)
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms)
            Return sr.ReadToEnd
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
            If (Not (ms) Is Nothing) Then
                ms.Dispose
            End If
        End Try
    End Function

    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Try-style parse: returns False and the exception instead of throwing, with obj set to
    ''' Nothing on failure.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As order, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As order) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Expects order as the root element in the data-contract namespace; a document whose root is
    ''' project fails here, because the expected root does not match.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As order
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),order)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    Public Overridable Function Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            Save(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    Public Overridable Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Save(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Sub Save(ByVal fileName As String)
        Save(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Builds the XML first and only then truncates and writes fileName, with a trailing line break
    ''' after the XML.
    ''' </summary>
    Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            sw = New System.IO.StreamWriter(fileName, false, encoding)
            sw.WriteLine(xml)
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the throwing Load so that any file or parse error comes back as False together with
    ''' the exception.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As order, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Load(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    Public Shared Function Load(ByVal fileName As String, ByRef obj As order, ByRef exception As System.Exception) As Boolean
        Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function Load(ByVal fileName As String, ByRef obj As order) As Boolean
        Dim exception As System.Exception = Nothing
        Return Load(fileName, obj, exception)
    End Function

    Public Shared Function Load(ByVal fileName As String) As order
        Return Load(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads fileName fully with the given encoding, closes it, and then parses the text as an
    ''' order.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As order
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            fs.Close
            Return Deserialize(xml)
        Finally
            If (Not (fs) Is Nothing) Then
                fs.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
End Class

''' <summary>
''' A single name-value pair, written as one element with two attributes; for example name "width"
''' and value "600" give a param element whose name attribute is width and whose value attribute is
''' 600.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/HomagGroup.ProductionManager.Core.Logic.Import"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/HomagGroup.ProductionManager.Core.Logic.Import", IsNullable:=true)>  _
Public Class param
    
    ''' <summary>
    ''' Kept as a string; the code puts no limit on it, and duplicate names in one list are kept as
    ''' separate items.
    ''' </summary>
    Private nameField As String
    
    ''' <summary>
    ''' Always text, even for numbers; any conversion is left to the code that reads it.
    ''' </summary>
    Private valueField As String
    
    ''' <summary>
    ''' Mapped to an XML attribute rather than a child element; when the value is Nothing the
    ''' attribute is left out, and after loading it reads back as Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property value() As String
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Unlike the list-holding classes, nothing is set here, so both name and value start as
    ''' Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    
    ''' <summary>
    ''' Serializer for param alone, used only when a param is saved or loaded as the root of a
    ''' document.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(param))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Gives the param as a full XML document of its own, with a declaration and a param root
    ''' element.
    ''' </summary>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream
            Dim xmlWriterSettings As New System.Xml.XmlWriterSettings
            xmlWriterSettings.Encoding = encoding
            Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, xmlWriterSettings)
            Serializer.Serialize(xmlWriter, Me)
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms)
            Return sr.ReadToEnd
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
            If (Not (ms) Is Nothing) Then
                ms.Dispose
            End If
        End Try
    End Function

    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Try-style parse of a param document; failures give False, Nothing and the exception.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As param, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As param) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throwing parse; the root element must be param in the expected namespace.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As param
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),param)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    Public Overridable Function Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            Save(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    Public Overridable Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Save(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Sub Save(ByVal fileName As String)
        Save(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Builds the text before opening the file, then overwrites fileName with it plus a trailing
    ''' line break.
    ''' </summary>
    Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            sw = New System.IO.StreamWriter(fileName, false, encoding)
            sw.WriteLine(xml)
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Try-style load of a param file, catching any exception from opening, reading or parsing.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As param, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Load(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    Public Shared Function Load(ByVal fileName As String, ByRef obj As param, ByRef exception As System.Exception) As Boolean
        Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function Load(ByVal fileName As String, ByRef obj As param) As Boolean
        Dim exception As System.Exception = Nothing
        Return Load(fileName, obj, exception)
    End Function

    Public Shared Function Load(ByVal fileName As String) As param
        Return Load(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Same read-then-parse steps as the other classes, with the result cast to param.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As param
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            fs.Close
            Return Deserialize(xml)
        Finally
            If (Not (fs) Is Nothing) Then
                fs.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
End Class

''' <summary>
''' A node of a tree: it has the same three lists as an order, and because its entities list holds
''' more entity objects, the tree can nest to any depth.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/HomagGroup.ProductionManager.Core.Logic.Import"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/HomagGroup.ProductionManager.Core.Logic.Import", IsNullable:=true)>  _
Public Class entity
    
    Private propertiesField As System.Collections.Generic.List(Of param)
    
    Private imagesField As System.Collections.Generic.List(Of image)
    
    ''' <summary>
    ''' Child entities; serialization walks them recursively, so the depth of the output matches the
    ''' depth of this tree.
    ''' </summary>
    Private entitiesField As System.Collections.Generic.List(Of entity)
    
    <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true)>  _
    Public Property properties() As System.Collections.Generic.List(Of param)
        Get
            Return Me.propertiesField
        End Get
        Set
            Me.propertiesField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true)>  _
    Public Property images() As System.Collections.Generic.List(Of image)
        Get
            Return Me.imagesField
        End Get
        Set
            Me.imagesField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true)>  _
    Public Property entities() As System.Collections.Generic.List(Of entity)
        Get
            Return Me.entitiesField
        End Get
        Set
            Me.entitiesField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each new entity starts with three empty lists, so a leaf is written with empty properties,
    ''' images and entities elements rather than leaving them out.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.entitiesField = New System.Collections.Generic.List(Of entity)
        Me.imagesField = New System.Collections.Generic.List(Of image)
        Me.propertiesField = New System.Collections.Generic.List(Of param)
    End Sub
    
    
    ''' <summary>
    ''' Shared serializer for documents whose root is a single entity, made on first use.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(entity))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Serializes this entity together with all its nested children, as one string in the given
    ''' encoding.
    ''' </summary>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream
            Dim xmlWriterSettings As New System.Xml.XmlWriterSettings
            xmlWriterSettings.Encoding = encoding
            Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, xmlWriterSettings)
            Serializer.Serialize(xmlWriter, Me)
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms)
            Return sr.ReadToEnd
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
            If (Not (ms) Is Nothing) Then
                ms.Dispose
            End If
        End Try
    End Function

    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Try-style parse: any exception becomes False with obj Nothing and the exception handed back.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As entity, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As entity) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Rebuilds the whole subtree from the XML string; the root element must be entity.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As entity
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),entity)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    Public Overridable Function Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            Save(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    Public Overridable Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Save(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Sub Save(ByVal fileName As String)
        Save(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Writes this entity and its full subtree to fileName, replacing the file; a serialization
    ''' failure leaves an existing file untouched.
    ''' </summary>
    Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            sw = New System.IO.StreamWriter(fileName, false, encoding)
            sw.WriteLine(xml)
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Try-style load of an entity file; errors from any step come back through the exception
    ''' argument.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As entity, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Load(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    Public Shared Function Load(ByVal fileName As String, ByRef obj As entity, ByRef exception As System.Exception) As Boolean
        Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function Load(ByVal fileName As String, ByRef obj As entity) As Boolean
        Dim exception As System.Exception = Nothing
        Return Load(fileName, obj, exception)
    End Function

    Public Shared Function Load(ByVal fileName As String) As entity
        Return Load(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Opens fileName read-only, reads it all with the given encoding, closes it, then parses the
    ''' text into an entity tree.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As entity
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            fs.Close
            Return Deserialize(xml)
        Finally
            If (Not (fs) Is Nothing) Then
                fs.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
End Class

''' <summary>
''' An image entry that carries only a list of name-value params; its content is whatever those
''' params hold.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/HomagGroup.ProductionManager.Core.Logic.Import"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/HomagGroup.ProductionManager.Core.Logic.Import", IsNullable:=true)>  _
Public Class image
    
    ''' <summary>
    ''' Params describing the image, written as a properties element of param elements, the same
    ''' shape used by order and entity.
    ''' </summary>
    Private propertiesField As System.Collections.Generic.List(Of param)
    
    <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true)>  _
    Public Property properties() As System.Collections.Generic.List(Of param)
        Get
            Return Me.propertiesField
        End Get
        Set
            Me.propertiesField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Starts with an empty params list, so new images can take params at once.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.propertiesField = New System.Collections.Generic.List(Of param)
    End Sub
    
    
    ''' <summary>
    ''' Serializer used when an image is saved or loaded as the root of its own document.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(image))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Same in-memory round trip as the other classes: write XML bytes in the given encoding,
    ''' rewind, and decode them to a string.
    ''' </summary>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream
            Dim xmlWriterSettings As New System.Xml.XmlWriterSettings
            xmlWriterSettings.Encoding = encoding
            Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, xmlWriterSettings)
            Serializer.Serialize(xmlWriter, Me)
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms)
            Return sr.ReadToEnd
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
            If (Not (ms) Is Nothing) Then
                ms.Dispose
            End If
        End Try
    End Function

    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Try-style parse of an image document, returning False and the exception on any failure.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As image, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As image) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throwing parse; the text must have image as its root element in the expected namespace.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As image
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),image)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function

    Public Overridable Function Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            Save(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    Public Overridable Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Save(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Sub Save(ByVal fileName As String)
        Save(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serializes first, then creates or truncates fileName and writes the XML with a trailing
    ''' newline in the same encoding.
    ''' </summary>
    Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            sw = New System.IO.StreamWriter(fileName, false, encoding)
            sw.WriteLine(xml)
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub

    Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As image, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Load(fileName, encoding)
            Return true
        Catch ex As System.Exception
            exception = ex
            Return false
        End Try
    End Function

    Public Shared Function Load(ByVal fileName As String, ByRef obj As image, ByRef exception As System.Exception) As Boolean
        Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function Load(ByVal fileName As String, ByRef obj As image) As Boolean
        Dim exception As System.Exception = Nothing
        Return Load(fileName, obj, exception)
    End Function

    Public Shared Function Load(ByVal fileName As String) As image
        Return Load(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the file fully with the given encoding, releases it, and parses the text into an image
    ''' with its params.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As image
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            fs.Close
            Return Deserialize(xml)
        Finally
            If (Not (fs) Is Nothing) Then
                fs.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
End Class
End Namespace
