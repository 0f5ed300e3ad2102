' Wraps four lists (end shapes, boards, strings, additional shapes) so each can be read and
' written as XML whose root element carries the class name and whose list items appear as repeated
' child elements in one shared namespace. Every class offers two round trips. Serialize and
' Deserialize work on strings. Save and Load work on files, and they are built on the string pair:
' Save writes the output of Serialize, and Load reads the whole file into a string and passes it
' to Deserialize. Each class keeps one lazily created XmlSerializer in a Shared field and reuses
' it for every call. The ByRef overloads call the throwing versions and turn any exception into a
' False result plus the caught exception.
Imports System.Linq
Imports System.Xml
Imports QuateTor.Interfaces

Namespace MaterialExportXml

    ''' <summary>
    ''' The root element is named ArrayOfEndShape because the root attribute gives no element name,
    ''' and it must be in the namespace set here. A document whose root has another name or
    ''' namespace fails in Deserialize.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.eficad.com//SWOODMat"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=true)>  _
    Public Class ArrayOfEndShape

        ''' <summary>
        ''' Backing list for EndShape. It stays Nothing until it is assigned or filled by
        ''' deserialization, and while it is Nothing, serializing writes no EndShape elements.
        ''' </summary>
        Private endShapeField As List(Of EndShape)

        ''' <summary>
        ''' Each list item is written as a sibling EndShape element directly under the root, with no
        ''' wrapping collection element. Because IsNullable is True, a Nothing item becomes an
        ''' element marked xsi:nil instead of being left out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("EndShape", IsNullable:=true)>  _
        Public Property EndShape() As List(Of EndShape)
            Get
                Return Me.endShapeField
            End Get
            Set
                Me.endShapeField = value
            End Set
        End Property

        '''<summary>
        '''Serializes current ArrayOfEndShape object into an XML document
        '''</summary>
        '''<returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            ' Returns the XML as text. The shared serializer writes encoded bytes into a memory
            ' stream, the stream is rewound, and the bytes are read back through a StreamReader.
            Dim streamReader As System.IO.StreamReader = Nothing
            Dim memoryStream As System.IO.MemoryStream = Nothing
            Try
                memoryStream = New System.IO.MemoryStream()
                ' The first call to the Serializer property builds the shared serializer for this
                ' class; later calls reuse it.
                Serializer.Serialize(memoryStream, Me)
                ' Writing leaves the position at the end of the stream, so without this Seek,
                ' ReadToEnd would return an empty string.
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
                streamReader = New System.IO.StreamReader(memoryStream)
                Return streamReader.ReadToEnd
            Finally
                ' Disposing the reader also closes the memory stream under it, so the second
                ' Dispose acts on a stream that is already closed and has no further effect.
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose
                End If
                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose
                End If
            End Try
        End Function

        '''<summary>
        '''Deserializes workflow markup into an ArrayOfEndShape object
        '''</summary>
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output ArrayOfEndShape object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As ArrayOfEndShape, ByRef exception As System.Exception) As Boolean
            ' Both outputs are reset before the attempt. On failure obj is Nothing and exception
            ' is set; on success exception is Nothing.
            exception = Nothing
            obj = Nothing
            Try
                ' The single-argument overload throws for null input, malformed markup, or a root
                ' element with the wrong name or namespace. Each of these is caught below and
                ' reported through the False result.
                obj = ArrayOfEndShape.Deserialize(xml)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function

        ''' <summary>
        ''' For callers that only need success or failure: the exception is captured into a local
        ''' and then discarded.
        ''' </summary>
        Public Shared Function Deserialize(xml As String, ByRef obj As ArrayOfEndShape) As Boolean
            Dim exception As System.Exception = Nothing
            Return ArrayOfEndShape.Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(xml As String) As ArrayOfEndShape
            Dim stringReader As System.IO.StringReader = Nothing
            Try
                ' The XML is read from characters rather than bytes, so any encoding named in its
                ' declaration has no effect on decoding. The cast only runs once the serializer
                ' has accepted the root element.
                stringReader = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),ArrayOfEndShape)
            Finally
                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose
                End If
            End Try
        End Function

        '''<summary>
        '''Saves current ArrayOfEndShape object into file
        '''</summary>
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can save file; otherwise, false</returns>
        Public Overridable Function Save(fileName As String, ByRef exception As System.Exception) As Boolean
            ' Cleared first, so a True result always comes with exception set to Nothing.
            exception = Nothing
            Try
                Save(fileName)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function

        Public Overridable Sub Save(fileName As String)
            Dim streamWriter As System.IO.StreamWriter = Nothing
            Try
                ' Serialization runs before the file is opened, so if it throws, no existing file
                ' is created or truncated.
                Dim xmlString As String = Serialize()
                Dim xmlFile As System.IO.FileInfo = New System.IO.FileInfo(fileName)
                ' CreateText creates the file or overwrites an existing one and writes UTF-8.
                ' WriteLine adds a line terminator after the XML text.
                streamWriter = xmlFile.CreateText
                streamWriter.WriteLine(xmlString)
                ' Closing flushes the text to disk. The Dispose in the Finally block covers the
                ' case where writing throws, and after a normal Close it has no further effect.
                streamWriter.Close
            Finally
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose
                End If
            End Try
        End Sub

        '''<summary>
        '''Deserializes xml markup from file into an ArrayOfEndShape object
        '''</summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output ArrayOfEndShape object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Load(fileName As String, ByRef obj As ArrayOfEndShape, ByRef exception As System.Exception) As Boolean
            ' Same contract as the string-based Deserialize wrapper, but the errors can also come
            ' from the file system, such as a missing file or a denied access.
            exception = Nothing
            obj = Nothing
            Try
                ' Any failure while opening, reading or parsing the file ends up in the Catch
                ' below.
                obj = ArrayOfEndShape.Load(fileName)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function

        Public Shared Function Load(fileName As String, ByRef obj As ArrayOfEndShape) As Boolean
            Dim exception As System.Exception = Nothing
            Return ArrayOfEndShape.Load(fileName, obj, exception)
        End Function

        Public Shared Function Load(fileName As String) As ArrayOfEndShape
            Dim fileStream As System.IO.FileStream = Nothing
            Dim xmlStream As System.IO.StreamReader = Nothing
            Try
                ' FileMode.Open requires the file to exist, and read-only access means the file is
                ' never modified here.
                fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                ' The reader detects the encoding from a byte order mark and otherwise assumes
                ' UTF-8, so files written by Save load back correctly.
                xmlStream = New System.IO.StreamReader(fileStream)
                Dim xml As String = xmlStream.ReadToEnd
                ' Both streams are closed before parsing, so the file handle is released while the
                ' string is deserialized.
                xmlStream.Close
                fileStream.Close
                Return ArrayOfEndShape.Deserialize(xml)
            Finally
                ' These Dispose calls matter only when opening or reading throws. After a normal
                ' Close, disposing again has no effect on either object.
                If (Not (fileStream) Is Nothing) Then
                    fileStream.Dispose
                End If
                If (Not (xmlStream) Is Nothing) Then
                    xmlStream.Dispose
                End If
            End Try
        End Function

        ''' <summary>
        ''' Building an XmlSerializer for a type is costly, so one instance per class is created on
        ''' first access and reused by every Serialize, Deserialize, Save and Load call of that
        ''' class.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                        sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ArrayOfEndShape))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' A single Shared field per class, common to all its instances and Nothing until the
        ''' Serializer property first runs.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    End Class

    ''' <summary>
    ''' Same layout as ArrayOfEndShape, with ArrayOfBoard as the root element name in the same
    ''' namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.eficad.com//SWOODMat"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=true)>  _
    Public Class ArrayOfBoard

        ''' <summary>
        ''' Holds the Board entries. It is Nothing until set, and serializing a Nothing list writes
        ''' an ArrayOfBoard root with no children.
        ''' </summary>
        Private boardField As List(Of Board)

        ''' <summary>
        ''' Board elements sit directly under the root, one per list item and in list order. A
        ''' Nothing entry is kept as a nil element because IsNullable is True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Board", IsNullable:=true)>  _
        Public Property Board() As List(Of Board)
            Get
                Return Me.boardField
            End Get
            Set
                Me.boardField = value
            End Set
        End Property

        '''<summary>
        '''Serializes current ArrayOfBoard object into an XML document
        '''</summary>
        '''<returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Dim streamReader As System.IO.StreamReader = Nothing
            Dim memoryStream As System.IO.MemoryStream = Nothing
            Try
                memoryStream = New System.IO.MemoryStream()
                ' The Serializer used here is the one built for ArrayOfBoard, not the one in the
                ' other classes. Each class has its own Shared instance.
                Serializer.Serialize(memoryStream, Me)
                ' Rewinding is required before reading; otherwise the reader starts at the end of
                ' the written bytes.
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
                streamReader = New System.IO.StreamReader(memoryStream)
                Return streamReader.ReadToEnd
            Finally
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose
                End If
                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose
                End If
            End Try
        End Function

        '''<summary>
        '''Deserializes workflow markup into an ArrayOfBoard object
        '''</summary>
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output ArrayOfBoard object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As ArrayOfBoard, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            ' Starting from Nothing guarantees that a failed call never hands back a partly built
            ' object.
            obj = Nothing
            Try
                obj = ArrayOfBoard.Deserialize(xml)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function

        Public Shared Function Deserialize(xml As String, ByRef obj As ArrayOfBoard) As Boolean
            Dim exception As System.Exception = Nothing
            Return ArrayOfBoard.Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(xml As String) As ArrayOfBoard
            Dim stringReader As System.IO.StringReader = Nothing
            Try
                stringReader = New System.IO.StringReader(xml)
                ' Throws if the root element is not ArrayOfBoard in the expected namespace. Only a
                ' matching root produces an ArrayOfBoard to cast.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),ArrayOfBoard)
            Finally
                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose
                End If
            End Try
        End Function

        '''<summary>
        '''Saves current ArrayOfBoard object into file
        '''</summary>
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can save file; otherwise, false</returns>
        Public Overridable Function Save(fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                ' Delegates to the Sub overload, so this wrapper gives the same file output and
                ' only changes how errors are reported.
                Save(fileName)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function

        Public Overridable Sub Save(fileName As String)
            Dim streamWriter As System.IO.StreamWriter = Nothing
            Try
                ' The complete XML is built in memory before the file is touched.
                Dim xmlString As String = Serialize()
                Dim xmlFile As System.IO.FileInfo = New System.IO.FileInfo(fileName)
                ' Any existing file at this path is replaced, not appended to.
                streamWriter = xmlFile.CreateText
                streamWriter.WriteLine(xmlString)
                streamWriter.Close
            Finally
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose
                End If
            End Try
        End Sub

        '''<summary>
        '''Deserializes xml markup from file into an ArrayOfBoard object
        '''</summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output ArrayOfBoard object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Load(fileName As String, ByRef obj As ArrayOfBoard, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                ' Reads the file and parses it through Deserialize. Missing files, unreadable
                ' files and XML errors all surface as the caught exception.
                obj = ArrayOfBoard.Load(fileName)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function

        Public Shared Function Load(fileName As String, ByRef obj As ArrayOfBoard) As Boolean
            Dim exception As System.Exception = Nothing
            Return ArrayOfBoard.Load(fileName, obj, exception)
        End Function

        Public Shared Function Load(fileName As String) As ArrayOfBoard
            Dim fileStream As System.IO.FileStream = Nothing
            Dim xmlStream As System.IO.StreamReader = Nothing
            Try
                ' The path must name an existing file; FileMode.Open does not create one.
                fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                xmlStream = New System.IO.StreamReader(fileStream)
                Dim xml As String = xmlStream.ReadToEnd
                xmlStream.Close
                fileStream.Close
                ' Parsing happens after both streams are closed, from the string already read.
                Return ArrayOfBoard.Deserialize(xml)
            Finally
                If (Not (fileStream) Is Nothing) Then
                    fileStream.Dispose
                End If
                If (Not (xmlStream) Is Nothing) Then
                    xmlStream.Dispose
                End If
            End Try
        End Function

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                        ' Built only once per process for ArrayOfBoard. Every later call returns
                        ' this same instance.
                        sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ArrayOfBoard))
                End If
                Return sSerializer
            End Get
        End Property

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    End Class

    ''' <summary>
    ''' Root element ArrayOfString in the same namespace. The items are plain text, not nested
    ''' objects.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.eficad.com//SWOODMat"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=true)>  _
    Public Class ArrayOfString

        ''' <summary>
        ''' Backing list for the text entries. It is Nothing until assigned or read from XML.
        ''' </summary>
        Private stringField As List(Of String)

        ''' <summary>
        ''' Each entry becomes a lowercase string element. An empty string is written as an empty
        ''' element and reads back as an empty string, while a Nothing entry is written with xsi:nil
        ''' and reads back as Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("string", IsNullable:=true)>  _
        Public Property [string]() As List(Of String)
            Get
                Return Me.stringField
            End Get
            Set
                Me.stringField = value
            End Set
        End Property

        '''<summary>
        '''Serializes current ArrayOfString object into an XML document
        '''</summary>
        '''<returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Dim streamReader As System.IO.StreamReader = Nothing
            Dim memoryStream As System.IO.MemoryStream = Nothing
            Try
                memoryStream = New System.IO.MemoryStream()
                ' Writes the ArrayOfString root and one element per entry into the memory stream.
                Serializer.Serialize(memoryStream, Me)
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
                streamReader = New System.IO.StreamReader(memoryStream)
                Return streamReader.ReadToEnd
            Finally
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose
                End If
                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose
                End If
            End Try
        End Function

        '''<summary>
        '''Deserializes workflow markup into an ArrayOfString object
        '''</summary>
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output ArrayOfString object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As ArrayOfString, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                ' Failures of the parsing overload come back here as a False result, with the
                ' caught exception in the output parameter.
                obj = ArrayOfString.Deserialize(xml)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function

        Public Shared Function Deserialize(xml As String, ByRef obj As ArrayOfString) As Boolean
            Dim exception As System.Exception = Nothing
            Return ArrayOfString.Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(xml As String) As ArrayOfString
            Dim stringReader As System.IO.StringReader = Nothing
            Try
                stringReader = New System.IO.StringReader(xml)
                ' The input string must contain a root element named ArrayOfString in the matching
                ' namespace, or the serializer throws.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),ArrayOfString)
            Finally
                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose
                End If
            End Try
        End Function

        '''<summary>
        '''Saves current ArrayOfString object into file
        '''</summary>
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can save file; otherwise, false</returns>
        Public Overridable Function Save(fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Save(fileName)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function

        Public Overridable Sub Save(fileName As String)
            Dim streamWriter As System.IO.StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize()
                Dim xmlFile As System.IO.FileInfo = New System.IO.FileInfo(fileName)
                streamWriter = xmlFile.CreateText
                ' The serialized text already contains the XML declaration, so a line terminator
                ' is the only thing added to it.
                streamWriter.WriteLine(xmlString)
                streamWriter.Close
            Finally
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose
                End If
            End Try
        End Sub

        '''<summary>
        '''Deserializes xml markup from file into an ArrayOfString object
        '''</summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output ArrayOfString object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Load(fileName As String, ByRef obj As ArrayOfString, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = ArrayOfString.Load(fileName)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function

        Public Shared Function Load(fileName As String, ByRef obj As ArrayOfString) As Boolean
            Dim exception As System.Exception = Nothing
            Return ArrayOfString.Load(fileName, obj, exception)
        End Function

        Public Shared Function Load(fileName As String) As ArrayOfString
            Dim fileStream As System.IO.FileStream = Nothing
            Dim xmlStream As System.IO.StreamReader = Nothing
            Try
                fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                xmlStream = New System.IO.StreamReader(fileStream)
                Dim xml As String = xmlStream.ReadToEnd
                xmlStream.Close
                fileStream.Close
                ' The file content is passed on as a whole string, so the entire file is held in
                ' memory during parsing.
                Return ArrayOfString.Deserialize(xml)
            Finally
                If (Not (fileStream) Is Nothing) Then
                    fileStream.Dispose
                End If
                If (Not (xmlStream) Is Nothing) Then
                    xmlStream.Dispose
                End If
            End Try
        End Function

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                        ' Created for ArrayOfString only; the other classes each build their own
                        ' instance.
                        sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ArrayOfString))
                End If
                Return sSerializer
            End Get
        End Property

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    End Class

    ''' <summary>
    ''' Root element ArrayOfAdditionalShape, in the same namespace as the other three wrappers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.eficad.com//SWOODMat"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=true)>  _
    Public Class ArrayOfAdditionalShape

        ''' <summary>
        ''' Stores the AdditionalShape items. It is Nothing until assigned or filled from XML.
        ''' </summary>
        Private additionalShapeField As List(Of AdditionalShape)

        ''' <summary>
        ''' One AdditionalShape element is written per entry, in list order, directly under the
        ''' root. Nothing entries become nil elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("AdditionalShape", IsNullable:=true)>  _
        Public Property AdditionalShape() As List(Of AdditionalShape)
            Get
                Return Me.additionalShapeField
            End Get
            Set
                Me.additionalShapeField = value
            End Set
        End Property

        '''<summary>
        '''Serializes current ArrayOfAdditionalShape object into an XML document
        '''</summary>
        '''<returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Dim streamReader As System.IO.StreamReader = Nothing
            Dim memoryStream As System.IO.MemoryStream = Nothing
            Try
                memoryStream = New System.IO.MemoryStream()
                ' Writes the object graph into memory; nothing goes to disk until Save writes the
                ' returned string.
                Serializer.Serialize(memoryStream, Me)
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
                streamReader = New System.IO.StreamReader(memoryStream)
                Return streamReader.ReadToEnd
            Finally
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose
                End If
                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose
                End If
            End Try
        End Function

        '''<summary>
        '''Deserializes workflow markup into an ArrayOfAdditionalShape object
        '''</summary>
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output ArrayOfAdditionalShape object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As ArrayOfAdditionalShape, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                ' Any exception from parsing is caught below and turns into a False result.
                obj = ArrayOfAdditionalShape.Deserialize(xml)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function

        Public Shared Function Deserialize(xml As String, ByRef obj As ArrayOfAdditionalShape) As Boolean
            Dim exception As System.Exception = Nothing
            Return ArrayOfAdditionalShape.Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(xml As String) As ArrayOfAdditionalShape
            Dim stringReader As System.IO.StringReader = Nothing
            Try
                stringReader = New System.IO.StringReader(xml)
                ' Rejects documents whose root element is not ArrayOfAdditionalShape in the
                ' expected namespace.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),ArrayOfAdditionalShape)
            Finally
                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose
                End If
            End Try
        End Function

        '''<summary>
        '''Saves current ArrayOfAdditionalShape object into file
        '''</summary>
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can save file; otherwise, false</returns>
        Public Overridable Function Save(fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Save(fileName)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function

        Public Overridable Sub Save(fileName As String)
            Dim streamWriter As System.IO.StreamWriter = Nothing
            Try
                ' A serialization error surfaces before any file is created or overwritten.
                Dim xmlString As String = Serialize()
                Dim xmlFile As System.IO.FileInfo = New System.IO.FileInfo(fileName)
                streamWriter = xmlFile.CreateText
                streamWriter.WriteLine(xmlString)
                streamWriter.Close
            Finally
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose
                End If
            End Try
        End Sub

        '''<summary>
        '''Deserializes xml markup from file into an ArrayOfAdditionalShape object
        '''</summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output ArrayOfAdditionalShape object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Load(fileName As String, ByRef obj As ArrayOfAdditionalShape, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                ' Every failure, from opening the file to parsing it, is reported through the
                ' ByRef exception.
                obj = ArrayOfAdditionalShape.Load(fileName)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function

        Public Shared Function Load(fileName As String, ByRef obj As ArrayOfAdditionalShape) As Boolean
            Dim exception As System.Exception = Nothing
            Return ArrayOfAdditionalShape.Load(fileName, obj, exception)
        End Function

        Public Shared Function Load(fileName As String) As ArrayOfAdditionalShape
            Dim fileStream As System.IO.FileStream = Nothing
            Dim xmlStream As System.IO.StreamReader = Nothing
            Try
                ' Opens an existing file read-only; a missing file throws FileNotFoundException,
                ' which the Load wrapper above catches.
                fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                xmlStream = New System.IO.StreamReader(fileStream)
                Dim xml As String = xmlStream.ReadToEnd
                xmlStream.Close
                fileStream.Close
                Return ArrayOfAdditionalShape.Deserialize(xml)
            Finally
                If (Not (fileStream) Is Nothing) Then
                    fileStream.Dispose
                End If
                If (Not (xmlStream) Is Nothing) Then
                    xmlStream.Dispose
                End If
            End Try
        End Function

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                        ' The cached instance lives for the rest of the process, so the cost of
                        ' building it is paid once per class.
                        sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ArrayOfAdditionalShape))
                End If
                Return sSerializer
            End Get
        End Property

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    End Class

End Namespace
