' Maps an XML exchange document onto four classes so it can be read from and written to strings
' and files through XmlSerializer. The root class holds one direction element and a list of object
' elements, each object holds a list of property elements, and each property carries a name, a
' format and a text value. Every class carries the same serialize, deserialize, save and load
' members, each backed by a serializer created once for that class and shared by all its
' instances. Save and Load sit on top of Serialize and Deserialize, and the Boolean overloads wrap
' the throwing ones, turning any exception into a False result plus an output exception.
Option Strict On
Option Explicit On

Namespace ABAS.BOM

    ''' <summary>
    ''' Maps a single Property element with no XML namespace; the type is marked anonymous, so it
    ''' has no named schema type of its own, and the element name is the class name. For example
    ''' Name "Length", Format "mm" and Value "25" are written as &lt;Property Name="Length"
    ''' Format="mm"&gt;25&lt;/Property&gt;.
    ''' </summary>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3190.0"),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)>
    Public Class [Property]
        ''' <summary>
        ''' Backing stores for the two attributes and the text; an attribute field left as Nothing
        ''' makes XmlSerializer leave that attribute out of the output.
        ''' </summary>
        Private nameField As String

        Private formatField As String

        Private valueField As String

        ''' <summary>
        ''' Single serializer for this class, built on first use by the Serializer property and then
        ''' reused by every instance and every shared method, since constructing an XmlSerializer is
        ''' costly.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Written as an attribute named after the property, not as a child element; Format below
        ''' is handled the same way.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Format() As String
            Get
                Return Me.formatField
            End Get
            Set
                Me.formatField = Value
            End Set
        End Property

        ''' <summary>
        ''' Marked as the element's text content, so the value sits between the start and end tags
        ''' rather than in an attribute; on reading, the element text is put here.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = Value
            End Set
        End Property
#Region "Serialize/Deserialize"

        ''' <summary>
        ''' default serializer (XmlSerializer)
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                ' The first call builds the serializer for this type, and later calls return that
                ' same instance.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType([Property]))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current Property object into an XML document
        ''' </summary>
        ''' <param name="encoding">encoding</param>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize(
                   ByVal encoding As Text.Encoding) As String

            ' Assigned only inside the Try; if any step throws, the exception leaves the function
            ' and this value is never returned.
            Dim xml As String

            Dim streamReader As IO.StreamReader = Nothing
            Dim memoryStream As IO.MemoryStream = Nothing
            Try
                ' The serialized bytes are collected in memory first and then decoded back into a
                ' string.
                memoryStream = New IO.MemoryStream()
                Dim xmlWriterSettings As Xml.XmlWriterSettings = New Xml.XmlWriterSettings
                ' The chosen encoding sets both the bytes written and the encoding named in the
                ' XML declaration, e.g. UTF8 gives encoding="utf-8".
                xmlWriterSettings.Encoding = encoding


                ' Indent and OmitXmlDeclaration keep their defaults, so the result is the
                ' declaration followed by the whole element on one line.
                Dim xmlWriter As Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
                ' Writes this instance through the shared serializer, which flushes the writer, so
                ' the stream holds the full document afterwards.
                Serializer.Serialize(xmlWriter, Me)
                ' Writing left the position at the end of the stream; without rewinding, ReadToEnd
                ' would return an empty string.
                memoryStream.Seek(0, IO.SeekOrigin.Begin)

                ' Decodes with the same encoding used to write; the reader also recognises a byte
                ' order mark at the start and does not put it into the string.
                streamReader = New IO.StreamReader(memoryStream, encoding)
                xml = streamReader.ReadToEnd
            Finally
                ' The reader is disposed before the stream it wraps; the Nothing checks cover a
                ' failure that happens before either one was created.
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If
                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose()
                End If
            End Try

            Return xml
        End Function

        ''' <summary>
        ''' Serializes current Property object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            ' Default overload: same as passing UTF8, so the declaration reads encoding="utf-8".
            Return Serialize(System.Text.Encoding.UTF8)
        End Function


        ''' <summary>
        ''' Deserializes xml markup into a Property object
        ''' </summary>
        ''' <param name="xml">string xml markup to deserialize</param>
        ''' <param name="obj">Output Property object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(
           ByVal xml As String,
           ByRef obj As [Property],
           ByRef exception As Exception) As Boolean
            ' Both outputs are cleared first, so a caller never sees a stale object or exception
            ' from an earlier call.
            exception = Nothing
            obj = Nothing
            Try
                ' Any failure in the throwing overload, such as a Nothing string, malformed markup
                ' or a wrong root element, lands in the Catch instead of reaching the caller.
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
            End Try
            ' Reached only after a caught exception; obj is still Nothing at this point.
            Return False
        End Function
        Public Shared Function Deserialize(
           ByVal xml As String,
           ByRef obj As [Property]) As Boolean
            ' Same as the three-argument overload, but the exception is dropped and only the
            ' Boolean tells the caller whether obj was filled.
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Throwing form used by the other deserialize overloads and by Load. The markup must have
        ''' a root Property element with no namespace; anything else makes the serializer throw.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As [Property]
            Dim stringReader As IO.StringReader = Nothing
            Try
                ' A Nothing argument makes the StringReader constructor throw
                ' ArgumentNullException before any parsing starts.
                stringReader = New IO.StringReader(xml)
                ' Reading from a text reader means the encoding named in the XML declaration is
                ' ignored, since the input is already characters. Parse and mapping errors come
                ' out of XmlSerializer as InvalidOperationException with the cause as inner
                ' exception; the cast cannot fail because this serializer only produces this type.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), [Property])
            Finally
                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Serializes current Property object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function Save(
              ByVal fileName As String,
              ByVal encoding As System.Text.Encoding,
              ByRef exception As Exception) As Boolean
            ' Cleared first so the output only ever holds an exception from this call.
            exception = Nothing
            Try
                ' Delegates to the throwing overload; file errors and serialization errors both
                ' end in the Catch below.
                Save(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
            End Try
            Return False
        End Function
        Public Overridable Function Save(
              ByVal fileName As String,
              ByRef exception As Exception) As Boolean

            ' UTF8 overload; goes through the three-argument form, so it does not throw and
            ' reports failure through exception.
            Return Save(fileName, System.Text.Encoding.UTF8, exception)

        End Function
        Public Overridable Sub Save(
              ByVal fileName As String)

            ' UTF8 overload of the throwing form; exceptions reach the caller.
            Save(fileName, System.Text.Encoding.UTF8)

        End Sub
        Public Overridable Sub Save(
              ByVal fileName As String,
              ByVal encoding As System.Text.Encoding)

            Dim streamWriter As IO.StreamWriter = Nothing
            Try
                ' The document is built before the file is opened, so a serialization failure
                ' leaves any existing file untouched instead of emptying it.
                Dim xml As String = Serialize(encoding)
                ' False means overwrite rather than append; the file is created if absent, and the
                ' writer emits the encoding's byte order mark, which UTF8 has.
                streamWriter = New IO.StreamWriter(fileName, False, encoding)
                ' WriteLine appends a line break, so the file ends with one newline after the
                ' closing tag.
                streamWriter.WriteLine(xml)
                ' Close flushes buffered text to disk; the Dispose in Finally only matters when an
                ' exception skipped this line.
                streamWriter.Close()
            Finally
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Deserializes xml markup from file into a Property object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output Property object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Load(
           ByVal fileName As String,
           ByVal encoding As System.Text.Encoding,
           ByRef obj As [Property],
           ByRef exception As Exception) As Boolean
            ' Clears both outputs so a failed load leaves obj as Nothing.
            exception = Nothing
            obj = Nothing
            Try
                ' A missing file, an unreadable file and bad markup all end in the Catch below and
                ' return False.
                obj = Load(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
            End Try
            Return False
        End Function
        Public Shared Function Load(
           ByVal fileName As String,
           ByRef obj As [Property],
           ByRef exception As Exception) As Boolean
            ' UTF8 variant of the non-throwing load.
            Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function
        Public Shared Function Load(
           ByVal fileName As String,
           ByRef obj As [Property]) As Boolean
            Dim exception As Exception = Nothing
            ' Discards the exception; only the Boolean signals whether obj was set.
            Return Load(fileName, obj, exception)
        End Function
        Public Shared Function Load(ByVal fileName As String) As [Property]
            ' Throwing load that assumes UTF8 unless the file starts with a byte order mark.
            Return Load(fileName, System.Text.Encoding.UTF8)
        End Function
        Public Shared Function Load(
              ByVal fileName As String,
              ByVal encoding As System.Text.Encoding) As [Property]
            Dim file As IO.FileStream = Nothing
            Dim reader As IO.StreamReader = Nothing
            Try
                ' FileMode.Open requires the file to exist and throws FileNotFoundException
                ' otherwise; access is read-only.
                file = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                ' The given encoding is only a fallback: this constructor detects a byte order
                ' mark and uses the encoding it names, so a file saved as UTF-16 still loads when
                ' UTF8 is passed.
                reader = New IO.StreamReader(file, encoding)
                ' The whole file is read into memory as one string before any parsing.
                Dim xml As String = reader.ReadToEnd
                reader.Close()
                file.Close()

                ' Parsing runs after both streams are closed, so the file handle is already
                ' released if the markup turns out to be invalid.
                Return Deserialize(xml)
            Finally
                ' Dispose after Close has no further effect; these calls only release the streams
                ' when reading failed midway.
                If (Not (file) Is Nothing) Then
                    file.Dispose()
                End If
                If (Not (reader) Is Nothing) Then
                    reader.Dispose()
                End If
            End Try
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Maps a Direction element with no namespace whose Target attribute and text content are its
    ''' two fields, e.g. &lt;Direction Target="A"&gt;B&lt;/Direction&gt;; its members follow the
    ''' same steps as the Property class in this namespace.
    ''' </summary>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3190.0"),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)>
    Public Class Direction
        Private targetField As String

        Private valueField As String

        ''' <summary>
        ''' Its own lazily built serializer, separate from the one each other class keeps.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Public Sub New()
        End Sub

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Target() As String
            Get
                Return Me.targetField
            End Get
            Set
                Me.targetField = Value
            End Set
        End Property

        ''' <summary>
        ''' Text content of the element, read and written between the tags.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = Value
            End Set
        End Property
#Region "Serialize/Deserialize"

        ''' <summary>
        ''' default serializer (XmlSerializer)
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                ' Built once for this type on first use, then returned on every later call.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Direction))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current Direction object into an XML document
        ''' </summary>
        ''' <param name="encoding">encoding</param>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize(
                   ByVal encoding As Text.Encoding) As String

            Dim xml As String

            Dim streamReader As IO.StreamReader = Nothing
            Dim memoryStream As IO.MemoryStream = Nothing
            Try
                memoryStream = New IO.MemoryStream()
                Dim xmlWriterSettings As Xml.XmlWriterSettings = New Xml.XmlWriterSettings
                xmlWriterSettings.Encoding = encoding


                ' Same single-line output as Property: the declaration plus the element, encoded
                ' with the chosen encoding.
                Dim xmlWriter As Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
                Serializer.Serialize(xmlWriter, Me)
                ' Rewind so the reader starts at the first written byte.
                memoryStream.Seek(0, IO.SeekOrigin.Begin)

                streamReader = New IO.StreamReader(memoryStream, encoding)
                xml = streamReader.ReadToEnd
            Finally
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If
                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose()
                End If
            End Try

            Return xml
        End Function

        ''' <summary>
        ''' Serializes current Direction object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Return Serialize(System.Text.Encoding.UTF8)
        End Function


        ''' <summary>
        ''' Deserializes xml markup into a Direction object
        ''' </summary>
        ''' <param name="xml">string xml markup to deserialize</param>
        ''' <param name="obj">Output Direction object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(
           ByVal xml As String,
           ByRef obj As Direction,
           ByRef exception As Exception) As Boolean
            ' Resets outputs so a failure leaves obj as Nothing and a success leaves exception as
            ' Nothing.
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
            End Try
            Return False
        End Function
        Public Shared Function Deserialize(
           ByVal xml As String,
           ByRef obj As Direction) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As Direction
            Dim stringReader As IO.StringReader = Nothing
            Try
                stringReader = New IO.StringReader(xml)
                ' The root element must be Direction with no namespace; otherwise the serializer
                ' throws InvalidOperationException.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), Direction)
            Finally
                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Serializes current Direction object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function Save(
              ByVal fileName As String,
              ByVal encoding As System.Text.Encoding,
              ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                Save(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
            End Try
            Return False
        End Function
        Public Overridable Function Save(
              ByVal fileName As String,
              ByRef exception As Exception) As Boolean

            Return Save(fileName, System.Text.Encoding.UTF8, exception)

        End Function
        Public Overridable Sub Save(
              ByVal fileName As String)

            Save(fileName, System.Text.Encoding.UTF8)

        End Sub
        Public Overridable Sub Save(
              ByVal fileName As String,
              ByVal encoding As System.Text.Encoding)

            Dim streamWriter As IO.StreamWriter = Nothing
            Try
                ' Serialized first so a failure does not truncate an existing file.
                Dim xml As String = Serialize(encoding)
                streamWriter = New IO.StreamWriter(fileName, False, encoding)
                ' A trailing line break follows the closing tag.
                streamWriter.WriteLine(xml)
                streamWriter.Close()
            Finally
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Deserializes xml markup from file into a Direction object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output Direction object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Load(
           ByVal fileName As String,
           ByVal encoding As System.Text.Encoding,
           ByRef obj As Direction,
           ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Load(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
            End Try
            Return False
        End Function
        Public Shared Function Load(
           ByVal fileName As String,
           ByRef obj As Direction,
           ByRef exception As Exception) As Boolean
            Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function
        Public Shared Function Load(
           ByVal fileName As String,
           ByRef obj As Direction) As Boolean
            Dim exception As Exception = Nothing
            Return Load(fileName, obj, exception)
        End Function
        Public Shared Function Load(ByVal fileName As String) As Direction
            Return Load(fileName, System.Text.Encoding.UTF8)
        End Function
        Public Shared Function Load(
              ByVal fileName As String,
              ByVal encoding As System.Text.Encoding) As Direction
            Dim file As IO.FileStream = Nothing
            Dim reader As IO.StreamReader = Nothing
            Try
                ' Throws if the file does not exist.
                file = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                ' A byte order mark in the file overrides the passed encoding.
                reader = New IO.StreamReader(file, encoding)
                Dim xml As String = reader.ReadToEnd
                reader.Close()
                file.Close()

                ' Parsed only after the file is closed.
                Return Deserialize(xml)
            Finally
                If (Not (file) Is Nothing) Then
                    file.Dispose()
                End If
                If (Not (reader) Is Nothing) Then
                    reader.Dispose()
                End If
            End Try
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Maps an Object element carrying five string attributes and any number of Property child
    ''' elements, e.g. &lt;Object ObjectType="T" ErpId="1"&gt;&lt;Property
    ''' Name="N"&gt;v&lt;/Property&gt;&lt;/Object&gt;; attributes left as Nothing are not written.
    ''' </summary>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3190.0"),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)>
    Public Class [Object]
        ''' <summary>
        ''' Holds the Property children; each item becomes one Property element directly inside
        ''' Object, with no wrapping list element.
        ''' </summary>
        Private propertyField As System.Collections.Generic.List(Of [Property])

        Private objectTypeField As String

        Private erpIdField As String

        Private SolidWorksMasterIdField As String

        Private SolidWorksPersistableMasterIdField As String

        Private mappingNameField As String

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        ''' <summary>
        ''' The list starts empty rather than Nothing, so callers can add properties right away, and
        ''' an instance with no properties writes no Property elements.
        ''' </summary>
        Public Sub New()
            Me.propertyField = New System.Collections.Generic.List(Of [Property])
        End Sub

        ''' <summary>
        ''' XmlElement with a name turns the list into repeated sibling elements; reading collects
        ''' every Property child into this list in document order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Property")>
        Public Property [Property]() As System.Collections.Generic.List(Of [Property])
            Get
                Return Me.propertyField
            End Get
            Set
                ' Setting Nothing is allowed; the list is then simply not written.
                Me.propertyField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property ObjectType() As String
            Get
                Return Me.objectTypeField
            End Get
            Set
                Me.objectTypeField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property ErpId() As String
            Get
                Return Me.erpIdField
            End Get
            Set
                Me.erpIdField = Value
            End Set
        End Property

        ''' <summary>
        ''' These remaining id attributes, like ObjectType and ErpId, are written as attributes
        ''' named after their properties.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property SolidWorksMasterId() As String
            Get
                Return Me.SolidWorksMasterIdField
            End Get
            Set
                Me.SolidWorksMasterIdField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property SolidWorksPersistableMasterId() As String
            Get
                Return Me.SolidWorksPersistableMasterIdField
            End Get
            Set
                Me.SolidWorksPersistableMasterIdField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property MappingName() As String
            Get
                Return Me.mappingNameField
            End Get
            Set
                Me.mappingNameField = Value
            End Set
        End Property
#Region "Serialize/Deserialize"

        ''' <summary>
        ''' default serializer (XmlSerializer)
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    ' This serializer also handles the nested Property elements; it does not use
                    ' the Property class's own serializer.
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType([Object]))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current Object object into an XML document
        ''' </summary>
        ''' <param name="encoding">encoding</param>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize(
                   ByVal encoding As Text.Encoding) As String

            Dim xml As String

            Dim streamReader As IO.StreamReader = Nothing
            Dim memoryStream As IO.MemoryStream = Nothing
            Try
                memoryStream = New IO.MemoryStream()
                Dim xmlWriterSettings As Xml.XmlWriterSettings = New Xml.XmlWriterSettings
                xmlWriterSettings.Encoding = encoding


                Dim xmlWriter As Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
                ' Property children are written in list order inside the Object element.
                Serializer.Serialize(xmlWriter, Me)
                memoryStream.Seek(0, IO.SeekOrigin.Begin)

                streamReader = New IO.StreamReader(memoryStream, encoding)
                xml = streamReader.ReadToEnd
            Finally
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If
                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose()
                End If
            End Try

            Return xml
        End Function

        ''' <summary>
        ''' Serializes current Object object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Return Serialize(System.Text.Encoding.UTF8)
        End Function


        ''' <summary>
        ''' Deserializes xml markup into an Object object
        ''' </summary>
        ''' <param name="xml">string xml markup to deserialize</param>
        ''' <param name="obj">Output Object object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(
           ByVal xml As String,
           ByRef obj As [Object],
           ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
            End Try
            Return False
        End Function
        Public Shared Function Deserialize(
           ByVal xml As String,
           ByRef obj As [Object]) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As [Object]
            Dim stringReader As IO.StringReader = Nothing
            Try
                stringReader = New IO.StringReader(xml)
                ' The root element must be Object with no namespace; nested Property elements are
                ' read into the list.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), [Object])
            Finally
                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Serializes current Object object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function Save(
              ByVal fileName As String,
              ByVal encoding As System.Text.Encoding,
              ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                Save(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
            End Try
            Return False
        End Function
        Public Overridable Function Save(
              ByVal fileName As String,
              ByRef exception As Exception) As Boolean

            Return Save(fileName, System.Text.Encoding.UTF8, exception)

        End Function
        Public Overridable Sub Save(
              ByVal fileName As String)

            Save(fileName, System.Text.Encoding.UTF8)

        End Sub
        Public Overridable Sub Save(
              ByVal fileName As String,
              ByVal encoding As System.Text.Encoding)

            Dim streamWriter As IO.StreamWriter = Nothing
            Try
                ' Serialized before the file is opened, so an error leaves an existing file as it
                ' was.
                Dim xml As String = Serialize(encoding)
                streamWriter = New IO.StreamWriter(fileName, False, encoding)
                streamWriter.WriteLine(xml)
                streamWriter.Close()
            Finally
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Deserializes xml markup from file into an Object object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output Object object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Load(
           ByVal fileName As String,
           ByVal encoding As System.Text.Encoding,
           ByRef obj As [Object],
           ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Load(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
            End Try
            Return False
        End Function
        Public Shared Function Load(
           ByVal fileName As String,
           ByRef obj As [Object],
           ByRef exception As Exception) As Boolean
            Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function
        Public Shared Function Load(
           ByVal fileName As String,
           ByRef obj As [Object]) As Boolean
            Dim exception As Exception = Nothing
            Return Load(fileName, obj, exception)
        End Function
        Public Shared Function Load(ByVal fileName As String) As [Object]
            Return Load(fileName, System.Text.Encoding.UTF8)
        End Function
        Public Shared Function Load(
              ByVal fileName As String,
              ByVal encoding As System.Text.Encoding) As [Object]
            Dim file As IO.FileStream = Nothing
            Dim reader As IO.StreamReader = Nothing
            Try
                ' A missing file throws FileNotFoundException, which the Boolean overloads turn
                ' into False.
                file = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                reader = New IO.StreamReader(file, encoding)
                Dim xml As String = reader.ReadToEnd
                reader.Close()
                file.Close()

                ' Parsed after both streams are closed.
                Return Deserialize(xml)
            Finally
                If (Not (file) Is Nothing) Then
                    file.Dispose()
                End If
                If (Not (reader) Is Nothing) Then
                    reader.Dispose()
                End If
            End Try
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Root of the exchange document: one Direction child element and any number of Object child
    ''' elements, with the root element named after this class and placed in no namespace.
    ''' </summary>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3190.0"),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)>
    Public Class SolidWorksExchange
        ''' <summary>
        ''' Holds the Direction child; the property has no XML attribute, so it is written as a
        ''' child element named Direction.
        ''' </summary>
        Private directionField As Direction

        ''' <summary>
        ''' Object children, written as repeated Object elements directly under the root.
        ''' </summary>
        Private objectField As System.Collections.Generic.List(Of [Object])

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        ''' <summary>
        ''' Both members start non-null, so a fresh instance writes an empty Direction element and
        ''' no Object elements, and callers can fill them without creating them first.
        ''' </summary>
        Public Sub New()
            Me.objectField = New System.Collections.Generic.List(Of [Object])
            Me.directionField = New Direction()
        End Sub

        ''' <summary>
        ''' No serialization attribute: it defaults to a child element named after the property, and
        ''' a value of Nothing leaves the element out.
        ''' </summary>
        Public Property Direction() As Direction
            Get
                Return Me.directionField
            End Get
            Set
                Me.directionField = Value
            End Set
        End Property

        ''' <summary>
        ''' Repeated Object elements with no wrapper element; reading adds each one in document
        ''' order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Object")>
        Public Property [Object]() As System.Collections.Generic.List(Of [Object])
            Get
                Return Me.objectField
            End Get
            Set
                Me.objectField = Value
            End Set
        End Property
#Region "Serialize/Deserialize"

        ''' <summary>
        ''' default serializer (XmlSerializer)
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    ' One serializer covers the whole tree: the root, Direction, Object and nested
                    ' Property elements.
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(SolidWorksExchange))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current SolidWorksExchange object into an XML document
        ''' </summary>
        ''' <param name="encoding">encoding</param>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize(
                   ByVal encoding As Text.Encoding) As String

            Dim xml As String

            Dim streamReader As IO.StreamReader = Nothing
            Dim memoryStream As IO.MemoryStream = Nothing
            Try
                memoryStream = New IO.MemoryStream()
                Dim xmlWriterSettings As Xml.XmlWriterSettings = New Xml.XmlWriterSettings
                xmlWriterSettings.Encoding = encoding


                Dim xmlWriter As Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
                ' Writes the whole tree, the Direction, the Objects and their Properties, as one
                ' document.
                Serializer.Serialize(xmlWriter, Me)
                ' Rewind before reading back, otherwise the result is empty.
                memoryStream.Seek(0, IO.SeekOrigin.Begin)

                streamReader = New IO.StreamReader(memoryStream, encoding)
                xml = streamReader.ReadToEnd
            Finally
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If
                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose()
                End If
            End Try

            Return xml
        End Function

        ''' <summary>
        ''' Serializes current SolidWorksExchange object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Return Serialize(System.Text.Encoding.UTF8)
        End Function


        ''' <summary>
        ''' Deserializes xml markup into a SolidWorksExchange object
        ''' </summary>
        ''' <param name="xml">string xml markup to deserialize</param>
        ''' <param name="obj">Output SolidWorksExchange object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(
           ByVal xml As String,
           ByRef obj As SolidWorksExchange,
           ByRef exception As Exception) As Boolean
            ' Outputs reset; on failure obj stays Nothing.
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
            End Try
            Return False
        End Function
        Public Shared Function Deserialize(
           ByVal xml As String,
           ByRef obj As SolidWorksExchange) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As SolidWorksExchange
            Dim stringReader As IO.StringReader = Nothing
            Try
                stringReader = New IO.StringReader(xml)
                ' The root element must carry this class's name and no namespace; nested elements
                ' are mapped onto Direction, Object and Property instances.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), SolidWorksExchange)
            Finally
                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Serializes current SolidWorksExchange object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function Save(
              ByVal fileName As String,
              ByVal encoding As System.Text.Encoding,
              ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                Save(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
            End Try
            Return False
        End Function
        Public Overridable Function Save(
              ByVal fileName As String,
              ByRef exception As Exception) As Boolean

            Return Save(fileName, System.Text.Encoding.UTF8, exception)

        End Function
        Public Overridable Sub Save(
              ByVal fileName As String)

            Save(fileName, System.Text.Encoding.UTF8)

        End Sub
        Public Overridable Sub Save(
              ByVal fileName As String,
              ByVal encoding As System.Text.Encoding)

            Dim streamWriter As IO.StreamWriter = Nothing
            Try
                ' Built before opening the file, so a serialization error does not empty an
                ' existing file.
                Dim xml As String = Serialize(encoding)
                ' Overwrites, creating the file if needed.
                streamWriter = New IO.StreamWriter(fileName, False, encoding)
                streamWriter.WriteLine(xml)
                streamWriter.Close()
            Finally
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Deserializes xml markup from file into a SolidWorksExchange object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output SolidWorksExchange object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Load(
           ByVal fileName As String,
           ByVal encoding As System.Text.Encoding,
           ByRef obj As SolidWorksExchange,
           ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Load(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
            End Try
            Return False
        End Function
        Public Shared Function Load(
           ByVal fileName As String,
           ByRef obj As SolidWorksExchange,
           ByRef exception As Exception) As Boolean
            Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function
        Public Shared Function Load(
           ByVal fileName As String,
           ByRef obj As SolidWorksExchange) As Boolean
            Dim exception As Exception = Nothing
            Return Load(fileName, obj, exception)
        End Function
        Public Shared Function Load(ByVal fileName As String) As SolidWorksExchange
            Return Load(fileName, System.Text.Encoding.UTF8)
        End Function
        Public Shared Function Load(
              ByVal fileName As String,
              ByVal encoding As System.Text.Encoding) As SolidWorksExchange
            Dim file As IO.FileStream = Nothing
            Dim reader As IO.StreamReader = Nothing
            Try
                ' Opening a missing file throws; the Boolean overloads report it as False along
                ' with the exception.
                file = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                ' A byte order mark in the file takes precedence over the passed encoding.
                reader = New IO.StreamReader(file, encoding)
                Dim xml As String = reader.ReadToEnd
                reader.Close()
                file.Close()

                ' Parsed after the file is closed.
                Return Deserialize(xml)
            Finally
                If (Not (file) Is Nothing) Then
                    file.Dispose()
                End If
                If (Not (reader) Is Nothing) Then
                    reader.Dispose()
                End If
            End Try
        End Function
#End Region

    End Class

End Namespace
