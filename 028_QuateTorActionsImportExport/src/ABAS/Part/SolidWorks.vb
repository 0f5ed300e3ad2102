' Maps an XML document onto four classes that XmlSerializer reads and writes: a SolidWorks root
' that holds one Direction and one Object, with the Object holding lists of Property and Link
' elements. Each class has the same persistence methods. Serialize renders the instance to a
' string through an in-memory stream, and Deserialize parses a string back. Save writes the
' Serialize result to a file, and Load reads a file's text and hands it to Deserialize. Each class
' keeps its own shared XmlSerializer, built on first use; overloads without an encoding use UTF-8,
' and the Boolean overloads catch any exception and return it through a ByRef argument instead of
' throwing.
Imports System.IO

Namespace ABAS.Part
''' <summary>
''' Maps an element named Link whose Name and Type are attributes and whose text content is Value;
''' for example &lt;Link Name="A" Type="B"&gt;C&lt;/Link&gt; reads as Name "A", Type "B", Value "C".
''' Inside Object the same shape is read once per list entry.
''' </summary>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3190.0"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="", IsNullable:=False)> _
Public Class Link

    Private nameField As String

    Private typeField As String

    Private valueField As String

    ''' <summary>
    ''' Written as an attribute; when Nothing the serializer omits the attribute, and reading an
    ''' element without it leaves the field Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property Type() As String
        Get
            Return Me.typeField
        End Get
        Set
            Me.typeField = value
        End Set
    End Property

    ''' <summary>
    ''' The text content is declared to the serializer as anyURI, but the property holds a plain
    ''' String; a Nothing value gives an element with no text.
    ''' </summary>
    <System.Xml.Serialization.XmlTextAttribute(DataType:="anyURI")> _
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Shared by every Link instance and filled lazily by Serializer, so the costly construction of
    ''' an XmlSerializer happens once and later calls reuse it.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
        Get
            If (Link.sSerializer Is Nothing) Then
                Link.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Link))
            End If
            Return Link.sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Writes Me through the cached serializer into a MemoryStream with the requested encoding,
    ''' then decodes those bytes back into a string. The XML declaration in the result names the
    ''' encoding argument, for example utf-8 for the parameterless overload.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim reader As System.IO.StreamReader = Nothing
        Dim stream As System.IO.MemoryStream = Nothing
        Try
            stream = New System.IO.MemoryStream()
            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stream, settings)
            Link.Serializer.Serialize(writer, Me)
            ' Rewinding is required because after writing, the position sits at the end of the
            ' stream and ReadToEnd would return an empty string.
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            ' This reader honours a byte order mark and otherwise decodes with the encoding
            ' argument, which also set the written bytes and the XML declaration. The caller
            ' receives an ordinary string.
            reader = New System.IO.StreamReader(stream, encoding)
            Return reader.ReadToEnd()
        Finally
            ' The Finally releases reader and stream even when serialization throws; the exception
            ' still propagates to the caller.
            If (Not reader Is Nothing) Then
                reader.Dispose()
            End If

            If (Not stream Is Nothing) Then
                stream.Dispose()
            End If

        End Try

    End Function

    Public Overridable Overloads Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Never throws for bad input. obj and exception are cleared first, so on failure obj is
    ''' Nothing and exception holds the cause. On success the result is True with exception Nothing.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Link, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Link.Deserialize(xml)
            Return True
        Catch e As System.Exception
            exception = e
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Discards the failure detail; callers see only the Boolean result and obj.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Link) As Boolean
        Dim exception As System.Exception = Nothing
        Return Link.Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' The root element must be Link with no namespace. A different root, an empty string or
    ''' malformed XML makes the serializer throw an InvalidOperationException, which reaches the
    ''' caller here.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As Link
        Dim stringReader As System.IO.StringReader = Nothing
        Try
            stringReader = New System.IO.StringReader(xml)
            Return (CType(Link.Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), Link))
        Finally
            If (Not stringReader Is Nothing) Then
                stringReader.Dispose()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Turns any failure of the throwing Save, such as a missing directory or denied access, into a
    ''' False result with the cause in exception.
    ''' </summary>
    Public Overridable Overloads Function Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            Me.Save(fileName, encoding)
            Return True
        Catch e As System.Exception
            exception = e
            Return False
        End Try

    End Function

    Public Overridable Overloads Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.Save(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Overloads Sub Save(ByVal fileName As String)
        Me.Save(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serializes before opening the file, so a serialization error leaves any existing file
    ''' untouched. With append False the file is then created or overwritten and receives the XML
    ''' followed by a line break.
    ''' </summary>
    Public Overridable Overloads Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As System.IO.StreamWriter = Nothing
        Try
            Dim xmlString As String = Me.Serialize(encoding)
            streamWriter = New System.IO.StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            ' Dispose after Close adds nothing, but it still releases the file when WriteLine
            ' throws before Close is reached.
            If (Not streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Same contract as the Boolean Deserialize: obj is Nothing and exception is set whenever
    ''' opening, reading or parsing fails.
    ''' </summary>
    Public Shared Overloads Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Link, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Link.Load(fileName, encoding)
            Return True
        Catch e As System.Exception
            exception = e
            Return False
        End Try

    End Function

    Public Shared Overloads Function Load(ByVal fileName As String, ByRef obj As Link, ByRef exception As System.Exception) As Boolean
        Return Link.Load(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Overloads Function Load(ByVal fileName As String, ByRef obj As Link) As Boolean
        Dim exception As System.Exception = Nothing
        Return Link.Load(fileName, obj, exception)
    End Function

    Public Shared Overloads Function Load(ByVal fileName As String) As Link
        Return Link.Load(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Opens an existing file read-only; FileMode.Open throws when the file is missing. It reads
    ''' all text with the given encoding and hands the text to Deserialize.
    ''' </summary>
    Public Shared Overloads Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Link
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            ' Closing before parsing means the file is no longer held open while Deserialize runs;
            ' the disposals in Finally matter only when something throws before these lines.
            file.Close()
            Return Link.Deserialize(xmlString)
        Finally
            If (Not file Is Nothing) Then
                file.Dispose()
            End If

            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If

        End Try

    End Function

End Class

''' <summary>
''' Maps an element named Direction with a Target attribute and free text as Value; &lt;Direction
''' Target="X"&gt;Y&lt;/Direction&gt; reads as Target "X", Value "Y".
''' </summary>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3190.0"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="", IsNullable:=False)> _
Public Class Direction

    Private targetField As String

    Private valueField As String

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property Target() As String
        Get
            Return Me.targetField
        End Get
        Set
            Me.targetField = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike Link.Value, no data type is declared, so the text is taken as an ordinary string.
    ''' </summary>
    <System.Xml.Serialization.XmlTextAttribute()> _
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Kept separate from Link's cache because each XmlSerializer is bound to the one root type it
    ''' was built for.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
        Get
            If (Direction.sSerializer Is Nothing) Then
                Direction.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Direction))
            End If
            Return Direction.sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Same steps as Link.Serialize: write to memory in the chosen encoding, rewind, then decode to
    ''' a string whose declaration names that encoding.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim reader As System.IO.StreamReader = Nothing
        Dim stream As System.IO.MemoryStream = Nothing
        Try
            stream = New System.IO.MemoryStream()
            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stream, settings)
            Direction.Serializer.Serialize(writer, Me)
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            reader = New System.IO.StreamReader(stream, encoding)
            Return reader.ReadToEnd()
        Finally
            If (Not reader Is Nothing) Then
                reader.Dispose()
            End If

            If (Not stream Is Nothing) Then
                stream.Dispose()
            End If

        End Try

    End Function

    Public Overridable Overloads Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Clears obj before parsing, so a failed call never leaves an earlier Direction in the
    ''' caller's variable.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Direction, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Direction.Deserialize(xml)
            Return True
        Catch e As System.Exception
            exception = e
            Return False
        End Try

    End Function

    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Direction) As Boolean
        Dim exception As System.Exception = Nothing
        Return Direction.Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Expects Direction as the root element. A document rooted at SolidWorks is rejected here even
    ''' though it contains a Direction, so parse it with SolidWorks.Deserialize and take the child
    ''' from there.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As Direction
        Dim stringReader As System.IO.StringReader = Nothing
        Try
            stringReader = New System.IO.StringReader(xml)
            Return (CType(Direction.Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), Direction))
        Finally
            If (Not stringReader Is Nothing) Then
                stringReader.Dispose()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Wraps the throwing Save so callers can branch on the Boolean instead of catching.
    ''' </summary>
    Public Overridable Overloads Function Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            Me.Save(fileName, encoding)
            Return True
        Catch e As System.Exception
            exception = e
            Return False
        End Try

    End Function

    Public Overridable Overloads Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.Save(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Overloads Sub Save(ByVal fileName As String)
        Me.Save(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Overwrites fileName. With the default UTF-8, the StreamWriter writes a byte order mark ahead
    ''' of the XML text.
    ''' </summary>
    Public Overridable Overloads Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As System.IO.StreamWriter = Nothing
        Try
            Dim xmlString As String = Me.Serialize(encoding)
            streamWriter = New System.IO.StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If (Not streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Reports open, read and parse failures alike through exception; nothing distinguishes them
    ''' except the exception type.
    ''' </summary>
    Public Shared Overloads Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Direction, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Direction.Load(fileName, encoding)
            Return True
        Catch e As System.Exception
            exception = e
            Return False
        End Try

    End Function

    Public Shared Overloads Function Load(ByVal fileName As String, ByRef obj As Direction, ByRef exception As System.Exception) As Boolean
        Return Direction.Load(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Overloads Function Load(ByVal fileName As String, ByRef obj As Direction) As Boolean
        Dim exception As System.Exception = Nothing
        Return Direction.Load(fileName, obj, exception)
    End Function

    Public Shared Overloads Function Load(ByVal fileName As String) As Direction
        Return Direction.Load(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads with the given encoding; the overloads without one pass UTF-8.
    ''' </summary>
    Public Shared Overloads Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Direction
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            file.Close()
            Return Direction.Deserialize(xmlString)
        Finally
            If (Not file Is Nothing) Then
                file.Dispose()
            End If

            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If

        End Try

    End Function

End Class

''' <summary>
''' Maps an element named Object. It carries five string attributes, and its Property and Link
''' children repeat directly beneath it without a wrapper element.
''' </summary>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3190.0"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="", IsNullable:=False)> _
Public Class [Object]

    ''' <summary>
    ''' Backs the repeated Property children; the constructor starts it as an empty list.
    ''' </summary>
    Private propertyField As List(Of [Property])

    Private linkField As List(Of Link)

    Private objectTypeField As String

    Private erpIdField As String

    Private solidWorksMasterIdField As String

    Private solidWorksPersistableMasterIdField As String

    Private mappingNameField As String

    ''' <summary>
    ''' XmlElement on a list makes each entry a sibling element, so
    ''' &lt;Object&gt;&lt;Property/&gt;&lt;Property/&gt;&lt;/Object&gt; fills a two-item list in
    ''' document order.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Property")> _
    Public Property [Property]() As List(Of [Property])
        Get
            Return Me.propertyField
        End Get
        Set
            Me.propertyField = value
        End Set
    End Property

    ''' <summary>
    ''' Each Link child is read with the Link mapping, so every entry keeps its own Name, Type and
    ''' text.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Link")> _
    Public Property Link() As List(Of Link)
        Get
            Return Me.linkField
        End Get
        Set
            Me.linkField = value
        End Set
    End Property

    ''' <summary>
    ''' Like the other four attributes, it is omitted on output while Nothing and left Nothing when
    ''' absent on input.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property ObjectType() As String
        Get
            Return Me.objectTypeField
        End Get
        Set
            Me.objectTypeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property ErpId() As String
        Get
            Return Me.erpIdField
        End Get
        Set
            Me.erpIdField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property SolidWorksMasterId() As String
        Get
            Return Me.solidWorksMasterIdField
        End Get
        Set
            Me.solidWorksMasterIdField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property SolidWorksPersistableMasterId() As String
        Get
            Return Me.solidWorksPersistableMasterIdField
        End Get
        Set
            Me.solidWorksPersistableMasterIdField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property MappingName() As String
        Get
            Return Me.mappingNameField
        End Get
        Set
            Me.mappingNameField = value
        End Set
    End Property

    ''' <summary>
    ''' Creates both lists so an Object built in code can take Add calls at once. An empty list
    ''' produces no child elements; a list replaced with Nothing through the setter is also left out
    ''' of the output.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.linkField = New List(Of Link)()
        Me.propertyField = New List(Of [Property])()
    End Sub

    ''' <summary>
    ''' One cached serializer for Object; building it also covers the Property and Link types
    ''' reached through its lists.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
        Get
            If ([Object].sSerializer Is Nothing) Then
                [Object].sSerializer = New System.Xml.Serialization.XmlSerializer(GetType([Object]))
            End If
            Return [Object].sSerializer
        End Get
    End Property

    ''' <summary>
    ''' In the resulting string the five attributes sit on the opening Object tag, followed by the
    ''' Property elements and then the Link elements, each in list order.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim reader As System.IO.StreamReader = Nothing
        Dim stream As System.IO.MemoryStream = Nothing
        Try
            stream = New System.IO.MemoryStream()
            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stream, settings)
            [Object].Serializer.Serialize(writer, Me)
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            reader = New System.IO.StreamReader(stream, encoding)
            Return reader.ReadToEnd()
        Finally
            If (Not reader Is Nothing) Then
                reader.Dispose()
            End If

            If (Not stream Is Nothing) Then
                stream.Dispose()
            End If

        End Try

    End Function

    Public Overridable Overloads Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' On failure obj is Nothing rather than a partly filled Object, because the assignment happens
    ''' only after parsing completes.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As [Object], ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = [Object].Deserialize(xml)
            Return True
        Catch e As System.Exception
            exception = e
            Return False
        End Try

    End Function

    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As [Object]) As Boolean
        Dim exception As System.Exception = Nothing
        Return [Object].Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Expects Object as the root; an Object nested inside a SolidWorks document is reached through
    ''' SolidWorks.Deserialize instead.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As [Object]
        Dim stringReader As System.IO.StringReader = Nothing
        Try
            stringReader = New System.IO.StringReader(xml)
            Return (CType([Object].Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), [Object]))
        Finally
            If (Not stringReader Is Nothing) Then
                stringReader.Dispose()
            End If

        End Try

    End Function

    Public Overridable Overloads Function Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            Me.Save(fileName, encoding)
            Return True
        Catch e As System.Exception
            exception = e
            Return False
        End Try

    End Function

    Public Overridable Overloads Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.Save(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Overloads Sub Save(ByVal fileName As String)
        Me.Save(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serialize runs first, so any failure in rendering the attributes or the list entries happens
    ''' before the file is opened or truncated.
    ''' </summary>
    Public Overridable Overloads Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As System.IO.StreamWriter = Nothing
        Try
            Dim xmlString As String = Me.Serialize(encoding)
            streamWriter = New System.IO.StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If (Not streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Same contract as the other Boolean loaders: True with obj set, or False with obj Nothing and
    ''' the cause in exception.
    ''' </summary>
    Public Shared Overloads Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As [Object], ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = [Object].Load(fileName, encoding)
            Return True
        Catch e As System.Exception
            exception = e
            Return False
        End Try

    End Function

    Public Shared Overloads Function Load(ByVal fileName As String, ByRef obj As [Object], ByRef exception As System.Exception) As Boolean
        Return [Object].Load(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Overloads Function Load(ByVal fileName As String, ByRef obj As [Object]) As Boolean
        Dim exception As System.Exception = Nothing
        Return [Object].Load(fileName, obj, exception)
    End Function

    Public Shared Overloads Function Load(ByVal fileName As String) As [Object]
        Return [Object].Load(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the whole file into a string and then parses it, so memory use grows with file size
    ''' and the file is closed before parsing.
    ''' </summary>
    Public Shared Overloads Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As [Object]
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            file.Close()
            Return [Object].Deserialize(xmlString)
        Finally
            If (Not file Is Nothing) Then
                file.Dispose()
            End If

            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If

        End Try

    End Function

End Class

''' <summary>
''' Maps the document root SolidWorks, which holds a Direction child and an Object child. It is the
''' type to Load for a whole document, since each child class on its own expects its own root
''' element.
''' </summary>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3190.0"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="", IsNullable:=False)> _
Public Class SolidWorks

    ''' <summary>
    ''' Neither property carries an Xml attribute, so each is written as a child element named after
    ''' the property: Direction and Object.
    ''' </summary>
    Private directionField As Direction

    Private objectField As [Object]

    Public Property Direction() As Direction
        Get
            Return Me.directionField
        End Get
        Set
            Me.directionField = value
        End Set
    End Property

    Public Property [Object]() As [Object]
        Get
            Return Me.objectField
        End Get
        Set
            Me.objectField = value
        End Set
    End Property

    ''' <summary>
    ''' Creating both children means a new instance serializes with an empty Direction and an empty
    ''' Object element. When a document lacks one of them, the property keeps this empty instance
    ''' rather than becoming Nothing; only setting it to Nothing in code leaves the element out.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.objectField = New [Object]()
        Me.directionField = New Direction()
    End Sub

    ''' <summary>
    ''' Cached separately for SolidWorks; building it also prepares the nested Direction and Object
    ''' mappings.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
        Get
            If (SolidWorks.sSerializer Is Nothing) Then
                SolidWorks.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(SolidWorks))
            End If
            Return SolidWorks.sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Produces the entire document, nested children included, as one string; Save writes exactly
    ''' this text to disk.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim reader As System.IO.StreamReader = Nothing
        Dim stream As System.IO.MemoryStream = Nothing
        Try
            stream = New System.IO.MemoryStream()
            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
            settings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stream, settings)
            SolidWorks.Serializer.Serialize(writer, Me)
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            reader = New System.IO.StreamReader(stream, encoding)
            Return reader.ReadToEnd()
        Finally
            If (Not reader Is Nothing) Then
                reader.Dispose()
            End If

            If (Not stream Is Nothing) Then
                stream.Dispose()
            End If

        End Try

    End Function

    Public Overridable Overloads Function Serialize() As String
        Return Me.Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Returns False with the cause in exception instead of throwing, and leaves obj Nothing on any
    ''' failure.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As SolidWorks, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = SolidWorks.Deserialize(xml)
            Return True
        Catch e As System.Exception
            exception = e
            Return False
        End Try

    End Function

    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As SolidWorks) As Boolean
        Dim exception As System.Exception = Nothing
        Return SolidWorks.Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' The root must be SolidWorks. Child elements the mapping does not know are skipped by the
    ''' serializer rather than causing a failure.
    ''' </summary>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As SolidWorks
        Dim stringReader As System.IO.StringReader = Nothing
        Try
            stringReader = New System.IO.StringReader(xml)
            Return (CType(SolidWorks.Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), SolidWorks))
        Finally
            If (Not stringReader Is Nothing) Then
                stringReader.Dispose()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Converts any exception from the throwing Save into a False result.
    ''' </summary>
    Public Overridable Overloads Function Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            Me.Save(fileName, encoding)
            Return True
        Catch e As System.Exception
            exception = e
            Return False
        End Try

    End Function

    Public Overridable Overloads Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Me.Save(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Overloads Sub Save(ByVal fileName As String)
        Me.Save(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Builds the whole document string first, then creates or overwrites fileName with it followed
    ''' by a line break.
    ''' </summary>
    Public Overridable Overloads Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As System.IO.StreamWriter = Nothing
        Try
            Dim xmlString As String = Me.Serialize(encoding)
            streamWriter = New System.IO.StreamWriter(fileName, False, encoding)
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If (Not streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Same contract as the other Boolean loaders: True with obj set, or False with obj Nothing and
    ''' the cause in exception.
    ''' </summary>
    Public Shared Overloads Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As SolidWorks, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = SolidWorks.Load(fileName, encoding)
            Return True
        Catch e As System.Exception
            exception = e
            Return False
        End Try

    End Function

    Public Shared Overloads Function Load(ByVal fileName As String, ByRef obj As SolidWorks, ByRef exception As System.Exception) As Boolean
        Return SolidWorks.Load(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Overloads Function Load(ByVal fileName As String, ByRef obj As SolidWorks) As Boolean
        Dim exception As System.Exception = Nothing
        Return SolidWorks.Load(fileName, obj, exception)
    End Function

    Public Shared Overloads Function Load(ByVal fileName As String) As SolidWorks
        Return SolidWorks.Load(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' The usual way to read a whole file: read the text, close the file, then parse with
    ''' SolidWorks.Deserialize, which fills the Direction and Object children in turn.
    ''' </summary>
    Public Shared Overloads Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As SolidWorks
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            file.Close()
            Return SolidWorks.Deserialize(xmlString)
        Finally
            If (Not file Is Nothing) Then
                file.Dispose()
            End If

            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If

        End Try

    End Function

End Class
End Namespace
