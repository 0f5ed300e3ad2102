' Maps a bill-of-materials XML document onto an object tree and moves that tree between objects,
' strings and files. Bom is the root and holds one ExternalMainName. That holds a list of
' ExternalGroupName entries, and each of those holds its Part list and one Group. Each of the four
' classes carries the same set of members: a lazily built shared XmlSerializer, Serialize to a
' string, Deserialize from a string, SaveToFile and LoadFromFile. File operations run through the
' string operations: SaveToFile serializes first and then writes the text, and LoadFromFile reads
' the whole file and then deserializes it. Overloads without an encoding use big-endian UTF-16 for
' both writing and reading, so a file saved with defaults loads with defaults, and the Boolean
' overloads turn any exception into False plus an output exception.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms
Imports QuateTor.Interfaces
Imports SpreadsheetGear
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Text

Namespace LANDETRA_BOM

    ''' <summary>
    ''' Root of the document. XmlRoot with an empty namespace writes the Bom element without a
    ''' namespace, and the constructor fills ExternalMainName so callers can build the tree straight
    ''' away.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)>
    Public Class Bom

        ''' <summary>
        ''' Replaced only through the setter, which accepts Nothing; when it is Nothing, the
        ''' serializer leaves the ExternalMainName element out of the output.
        ''' </summary>
        Private externalMainNameField As BomExternalMainName

        Public Sub New()
            MyBase.New()
            Me.externalMainNameField = New BomExternalMainName()
        End Sub

        Public Property ExternalMainName() As BomExternalMainName
            Get
                Return Me.externalMainNameField
            End Get
            Set(ByVal value As BomExternalMainName)
                Me.externalMainNameField = value
            End Set
        End Property


#Region "Serialize/Deserialize"
        ''' <summary>
        ''' Shared by all Bom instances and built on the first read of Serializer, so the cost of
        ''' building an XmlSerializer for the type is paid once per process.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Bom))
                End If
                Return sSerializer
            End Get
        End Property

        '''<summary>
        '''Serializes current Bom object into an XML document
        '''</summary>
        '''<returns>string object filled with XML data</returns>
        Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
            ' Declared outside the Try so that Finally can dispose whatever was created before a
            ' failure.
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ' The writer puts encoded bytes into this buffer, so the returned text is what the
                ' chosen encoding produces, including the encoding it names in the XML
                ' declaration.
                ms = New MemoryStream
                Dim xmlWriterSetting As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
                xmlWriterSetting.Encoding = encoding
                Dim writer As XmlWriter = XmlWriter.Create(ms, xmlWriterSetting)
                ' Writes the whole tree: ExternalMainName as a child element with its value
                ' attribute, and the group list as repeated ExternalGroupName elements without a
                ' wrapper.
                Serializer.Serialize(writer, Me)
                ' After writing, the position sits past the written bytes; without this rewind
                ' ReadToEnd would start at the end and return an empty string.
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms, encoding)
                ' The reader takes the encoding from the byte order mark the XmlWriter wrote for
                ' the chosen encoding, and falls back to that encoding when it has no preamble.
                Return sr.ReadToEnd
            Finally
                ' Disposing the reader also closes the memory stream, and the later Dispose on an
                ' already closed stream does nothing.
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Big-endian UTF-16 is the default here and in every SaveToFile and LoadFromFile overload
        ''' without an encoding, which keeps default saves and default loads matched.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Return Serialize(System.Text.Encoding.BigEndianUnicode)
        End Function

        '''<summary>
        ''' Deserializes xml markup into an Bom object
        ''' </summary>
        ''' <param name="xml">string object containing XML document</param>
        ''' <param name="obj">Output Bom object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if the xml was successfully deserialized</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Bom, ByRef exception As Exception) As Boolean
            ' Both outputs are cleared first. After a failure obj is Nothing rather than whatever
            ' the caller's variable held, and after a success exception is Nothing.
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Drops the exception detail, so the caller learns only whether the parse succeeded.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Bom) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Throwing variant that the Boolean overloads and LoadFromFile rely on. A null xml makes
        ''' the StringReader constructor throw, and an empty string fails in the XML reader.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As Bom
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                ' The serializer throws when the root element is not Bom, so the cast only ever
                ' receives a Bom instance.
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), Bom)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

        '''<summary>
        '''Serializes current Bom object into a file
        '''</summary>
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
            ' Cleared first so that a successful save reports Nothing.
            exception = Nothing
            Try
                ' Failures from serializing or from the file system, such as an invalid path, a
                ' missing directory or denied access, come back as False with the caught
                ' exception.
                SaveToFile(fileName, encoding)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            ' Forwards with the big-endian UTF-16 default and keeps the exception output.
            Return SaveToFile(fileName, System.Text.Encoding.BigEndianUnicode, exception)
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            SaveToFile(fileName, System.Text.Encoding.BigEndianUnicode)
        End Sub

        ''' <summary>
        ''' Builds the complete XML text in memory before the file is opened, so an exception from
        ''' Serialize leaves any existing file untouched.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
            Dim sw As StreamWriter = Nothing
            Try
                Dim xml As String = Serialize(encoding)
                ' Passing False for append overwrites an existing file rather than extending it.
                ' The writer also emits the encoding's preamble, which is what LoadFromFile's
                ' reader detects.
                sw = New StreamWriter(fileName, False, encoding)
                ' WriteLine adds a line break after the closing tag, so the file holds the
                ' serialized text plus one trailing newline.
                sw.WriteLine(xml)
                ' Close flushes the buffered text to disk; the Dispose in Finally covers the path
                ' where WriteLine throws before Close is reached.
                sw.Close()
            Finally
                If sw IsNot Nothing Then sw.Dispose()
            End Try
        End Sub

        '''<summary>
        '''Deserializes workflow markup from file into an Bom object
        '''</summary>
        '''<param name="fileName">full path of input xml file</param>
        '''<param name="obj">Output Bom object</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can deserialize and load file; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As Bom, ByRef exception As Exception) As Boolean
            ' Same contract as the Boolean Deserialize: outputs are cleared first, and a missing
            ' file, a read error or bad XML all end as False with the exception.
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Bom, ByRef exception As Exception) As Boolean
            Return LoadFromFile(fileName, System.Text.Encoding.BigEndianUnicode, obj, exception)
        End Function

        ''' <summary>
        ''' Discards the exception and uses the default encoding, so only success or failure reaches
        ''' the caller.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Bom) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As Bom
            Return LoadFromFile(fileName, System.Text.Encoding.BigEndianUnicode)
        End Function

        ''' <summary>
        ''' Reads the whole file, closes it, and only then parses, so the file is not held open
        ''' while the XML is deserialized.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As Bom
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' FileMode.Open needs an existing file and throws FileNotFoundException otherwise.
                ' FileAccess.Read lets read-only files load.
                fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                ' A byte order mark in the file overrides the encoding argument, so a UTF-8 file
                ' with a mark still loads under the big-endian UTF-16 default; without a mark, the
                ' given encoding decides how the bytes are read.
                sr = New System.IO.StreamReader(fs, encoding)
                Dim xml As String = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                ' Parsing runs after both streams are closed. An XML error therefore leaves no
                ' open handle on the file.
                Return Deserialize(xml)
            Finally
                If fs IsNot Nothing Then fs.Dispose()
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

#End Region
    End Class

    ''' <summary>
    ''' Content of the ExternalMainName element: a value attribute and the repeated
    ''' ExternalGroupName children. It has the same serialization members as Bom, with a serializer
    ''' built for this type alone.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class BomExternalMainName

        ''' <summary>
        ''' XmlElement on a list writes each entry as its own ExternalGroupName element directly
        ''' inside ExternalMainName, with no wrapper element; an empty list writes none.
        ''' </summary>
        Private externalGroupNameField As List(Of BomExternalMainNameExternalGroupName)

        Private valueField As String

        <System.Xml.Serialization.XmlElementAttribute("ExternalGroupName")>
        Public Property ExternalGroupName() As List(Of BomExternalMainNameExternalGroupName)
            Get
                Return Me.externalGroupNameField
            End Get
            Set(ByVal value As List(Of BomExternalMainNameExternalGroupName))
                Me.externalGroupNameField = value
            End Set
        End Property

        ''' <summary>
        ''' Mapped to an attribute named value. A Nothing string leaves the attribute out, and
        ''' reading back without it leaves the property Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property value() As String
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As String)
                Me.valueField = value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
            ' The list exists from construction, so callers can Add without a null check and the
            ' serializer appends the entries it reads to this instance.
            Me.externalGroupNameField = New List(Of BomExternalMainNameExternalGroupName)
        End Sub

#Region "Serialize/Deserialize"
        ''' <summary>
        ''' Kept separate from Bom's serializer because that one writes and expects a Bom root, not
        ''' this type.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(BomExternalMainName))
                End If
                Return sSerializer
            End Get
        End Property

        '''<summary>
        '''Serializes current Bom object into an XML document
        '''</summary>
        '''<returns>string object filled with XML data</returns>
        Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ms = New MemoryStream
                Dim xmlWriterSetting As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
                xmlWriterSetting.Encoding = encoding
                ' Same write path as Bom.Serialize: the encoding set on the writer settings
                ' decides both the bytes and the declared encoding.
                Dim writer As XmlWriter = XmlWriter.Create(ms, xmlWriterSetting)
                Serializer.Serialize(writer, Me)
                ' Rewinds the buffer before it is read back; otherwise the result would be empty.
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms, encoding)
                Return sr.ReadToEnd
            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function

        Public Overridable Function Serialize() As String
            Return Serialize(System.Text.Encoding.BigEndianUnicode)
        End Function

        '''<summary>
        ''' Deserializes xml markup into an Bom object
        ''' </summary>
        ''' <param name="xml">string object containing XML document</param>
        ''' <param name="obj">Output Bom object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if the xml was successfully deserialized</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As BomExternalMainName, ByRef exception As Exception) As Boolean
            ' Outputs are reset before the attempt, so a failed parse always leaves obj as
            ' Nothing.
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As BomExternalMainName) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As BomExternalMainName
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                ' The serializer throws when the root element does not match this type, so a Bom
                ' document passed here fails instead of returning a partial object.
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), BomExternalMainName)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

        '''<summary>
        '''Serializes current Bom object into a file
        '''</summary>
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
            ' Reports success with Nothing and a failure with the caught exception, without
            ' throwing.
            exception = Nothing
            Try
                SaveToFile(fileName, encoding)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            Return SaveToFile(fileName, System.Text.Encoding.BigEndianUnicode, exception)
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            SaveToFile(fileName, System.Text.Encoding.BigEndianUnicode)
        End Sub

        Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
            Dim sw As StreamWriter = Nothing
            Try
                ' The text is complete before the file is created or truncated.
                Dim xml As String = Serialize(encoding)
                ' Overwrites any existing file and writes with the same encoding that Serialize
                ' used for the declaration.
                sw = New StreamWriter(fileName, False, encoding)
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If sw IsNot Nothing Then sw.Dispose()
            End Try
        End Sub

        '''<summary>
        '''Deserializes workflow markup from file into an Bom object
        '''</summary>
        '''<param name="fileName">full path of input xml file</param>
        '''<param name="obj">Output Bom object</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can deserialize and load file; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As BomExternalMainName, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                ' Delegates to the throwing LoadFromFile and converts its exception into False.
                obj = LoadFromFile(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As BomExternalMainName, ByRef exception As Exception) As Boolean
            Return LoadFromFile(fileName, System.Text.Encoding.BigEndianUnicode, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As BomExternalMainName) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As BomExternalMainName
            Return LoadFromFile(fileName, System.Text.Encoding.BigEndianUnicode)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As BomExternalMainName
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' A missing file throws here, inside the Try, so the Boolean overloads report it
                ' as False.
                fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                ' A byte order mark in the file takes precedence over the encoding argument.
                sr = New System.IO.StreamReader(fs, encoding)
                Dim xml As String = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                Return Deserialize(xml)
            Finally
                If fs IsNot Nothing Then fs.Dispose()
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

#End Region
    End Class

    ''' <summary>
    ''' One group: a value attribute, repeated Part elements and a single Group element. The
    ''' constructor creates both the Group and the Part list, so a newly built group writes a Group
    ''' element even when nothing was assigned to it.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class BomExternalMainNameExternalGroupName

        ''' <summary>
        ''' Parts are written flat as repeated Part elements, with no wrapper element around them.
        ''' </summary>
        Private partField As List(Of BomExternalMainNameExternalGroupNamePart)

        ''' <summary>
        ''' Not marked with an attribute, so it maps to a child element named Group. When a loaded
        ''' document has no Group element, the instance made by the constructor stays, and Group is
        ''' Nothing only if the setter is given Nothing.
        ''' </summary>
        Private groupField As BomExternalMainNameExternalGroupNameGroup

        Private valueField As String

        <System.Xml.Serialization.XmlElementAttribute("Part")>
        Public Property Part() As List(Of BomExternalMainNameExternalGroupNamePart)
            Get
                Return Me.partField
            End Get
            Set(ByVal value As List(Of BomExternalMainNameExternalGroupNamePart))
                Me.partField = value
            End Set
        End Property

        Public Property Group() As BomExternalMainNameExternalGroupNameGroup
            Get
                Return Me.groupField
            End Get
            Set(ByVal value As BomExternalMainNameExternalGroupNameGroup)
                Me.groupField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property value() As String
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As String)
                Me.valueField = value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
            ' Both members are filled before the serializer reads into them, so a document lacking
            ' either part still yields usable objects.
            Me.groupField = New BomExternalMainNameExternalGroupNameGroup
            Me.partField = New List(Of BomExternalMainNameExternalGroupNamePart)
        End Sub

#Region "Serialize/Deserialize"
        ''' <summary>
        ''' Separate shared serializer for this type, created on first use and reused afterwards.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(BomExternalMainNameExternalGroupName))
                End If
                Return sSerializer
            End Get
        End Property

        '''<summary>
        '''Serializes current Bom object into an XML document
        '''</summary>
        '''<returns>string object filled with XML data</returns>
        Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ' The buffer collects the encoded bytes that the reader below turns back into
                ' text.
                ms = New MemoryStream
                Dim xmlWriterSetting As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
                xmlWriterSetting.Encoding = encoding
                Dim writer As XmlWriter = XmlWriter.Create(ms, xmlWriterSetting)
                Serializer.Serialize(writer, Me)
                ' Without this rewind the reader would start at the end of the buffer.
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms, encoding)
                Return sr.ReadToEnd
            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function

        Public Overridable Function Serialize() As String
            Return Serialize(System.Text.Encoding.BigEndianUnicode)
        End Function

        '''<summary>
        ''' Deserializes xml markup into an Bom object
        ''' </summary>
        ''' <param name="xml">string object containing XML document</param>
        ''' <param name="obj">Output Bom object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if the xml was successfully deserialized</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As BomExternalMainNameExternalGroupName, ByRef exception As Exception) As Boolean
            ' Clearing obj first guarantees Nothing on failure, whatever the caller passed in.
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As BomExternalMainNameExternalGroupName) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As BomExternalMainNameExternalGroupName
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                ' A root element that is not this type makes the serializer throw, which the
                ' Boolean overload turns into False.
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), BomExternalMainNameExternalGroupName)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

        '''<summary>
        '''Serializes current Bom object into a file
        '''</summary>
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                ' Exceptions from Serialize or from the file system are caught here and returned
                ' through exception.
                SaveToFile(fileName, encoding)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            Return SaveToFile(fileName, System.Text.Encoding.BigEndianUnicode, exception)
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            SaveToFile(fileName, System.Text.Encoding.BigEndianUnicode)
        End Sub

        Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
            Dim sw As StreamWriter = Nothing
            Try
                ' Serialization happens before the file is touched, so a failure cannot leave a
                ' half-written file.
                Dim xml As String = Serialize(encoding)
                sw = New StreamWriter(fileName, False, encoding)
                ' Adds one trailing line break after the XML text.
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If sw IsNot Nothing Then sw.Dispose()
            End Try
        End Sub

        '''<summary>
        '''Deserializes workflow markup from file into an Bom object
        '''</summary>
        '''<param name="fileName">full path of input xml file</param>
        '''<param name="obj">Output Bom object</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can deserialize and load file; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As BomExternalMainNameExternalGroupName, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                ' Returns True only when the file was read and parsed without an exception.
                obj = LoadFromFile(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As BomExternalMainNameExternalGroupName, ByRef exception As Exception) As Boolean
            Return LoadFromFile(fileName, System.Text.Encoding.BigEndianUnicode, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As BomExternalMainNameExternalGroupName) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As BomExternalMainNameExternalGroupName
            Return LoadFromFile(fileName, System.Text.Encoding.BigEndianUnicode)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As BomExternalMainNameExternalGroupName
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' Opens for reading only; the file must already exist.
                fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New System.IO.StreamReader(fs, encoding)
                Dim xml As String = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                ' The file is closed before the text is parsed.
                Return Deserialize(xml)
            Finally
                If fs IsNot Nothing Then fs.Dispose()
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

#End Region
    End Class

    ''' <summary>
    ''' One part, written as a Part element carrying the attributes PartNumber, ErpNumber, Amount,
    ''' Length and DeviceName, plus an OtherProperties child that wraps its property entries.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class BomExternalMainNameExternalGroupNamePart

        ''' <summary>
        ''' XmlArrayItem makes OtherProperties a wrapper element with one property child per list
        ''' entry; the list is created in the constructor, so the wrapper is present even when it
        ''' has no entries.
        ''' </summary>
        Private otherPropertiesField As List(Of BomExternalMainNameExternalGroupNamePartProperty)

        Private partNumberField As String

        Private erpNumberField As String

        ''' <summary>
        ''' A Double cannot be Nothing, so Amount is always written. A document without the
        ''' attribute leaves it at 0, and the serializer uses invariant formatting, so 2.5 is
        ''' written as "2.5" whatever the regional settings, while text such as "2,5" makes the load
        ''' fail.
        ''' </summary>
        Private amountField As Double

        ''' <summary>
        ''' Follows the same rules as Amount: always written, 0 when the attribute is absent,
        ''' invariant number format.
        ''' </summary>
        Private lengthField As Double

        Private deviceNameField As String

        Public Sub New()
            MyBase.New()
            Me.otherPropertiesField = New List(Of BomExternalMainNameExternalGroupNamePartProperty)
        End Sub

        <System.Xml.Serialization.XmlArrayItemAttribute("property", IsNullable:=False)>
        Public Property OtherProperties() As List(Of BomExternalMainNameExternalGroupNamePartProperty)
            Get
                Return Me.otherPropertiesField
            End Get
            Set(ByVal value As List(Of BomExternalMainNameExternalGroupNamePartProperty))
                Me.otherPropertiesField = value
            End Set
        End Property

        ''' <summary>
        ''' String attributes are left out when Nothing, and they read back as Nothing when absent.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property PartNumber() As String
            Get
                Return Me.partNumberField
            End Get
            Set(ByVal value As String)
                Me.partNumberField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property ErpNumber() As String
            Get
                Return Me.erpNumberField
            End Get
            Set(ByVal value As String)
                Me.erpNumberField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Amount() As Double
            Get
                Return Me.amountField
            End Get
            Set(ByVal value As Double)
                Me.amountField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Length() As Double
            Get
                Return Me.lengthField
            End Get
            Set(ByVal value As Double)
                Me.lengthField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property DeviceName() As String
            Get
                Return Me.deviceNameField
            End Get
            Set(ByVal value As String)
                Me.deviceNameField = value
            End Set
        End Property

#Region "Serialize/Deserialize"
        ''' <summary>
        ''' Serializer for this type only, built lazily and shared by all instances.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(BomExternalMainNameExternalGroupNamePart))
                End If
                Return sSerializer
            End Get
        End Property

        '''<summary>
        '''Serializes current Bom object into an XML document
        '''</summary>
        '''<returns>string object filled with XML data</returns>
        Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ' The encoded output is collected in memory before being decoded into the result
                ' string.
                ms = New MemoryStream
                Dim xmlWriterSetting As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
                xmlWriterSetting.Encoding = encoding
                Dim writer As XmlWriter = XmlWriter.Create(ms, xmlWriterSetting)
                Serializer.Serialize(writer, Me)
                ' Rewinds to the start so the reader sees the written bytes.
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms, encoding)
                Return sr.ReadToEnd
            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function

        Public Overridable Function Serialize() As String
            Return Serialize(System.Text.Encoding.BigEndianUnicode)
        End Function

        '''<summary>
        ''' Deserializes xml markup into an Bom object
        ''' </summary>
        ''' <param name="xml">string object containing XML document</param>
        ''' <param name="obj">Output Bom object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if the xml was successfully deserialized</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As BomExternalMainNameExternalGroupNamePart, ByRef exception As Exception) As Boolean
            ' Outputs are reset up front; a number that cannot be converted in Amount or Length is
            ' one way to get False here.
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As BomExternalMainNameExternalGroupNamePart) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As BomExternalMainNameExternalGroupNamePart
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                ' The cast is reached only when the root element matches this type; other roots
                ' throw inside the serializer.
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), BomExternalMainNameExternalGroupNamePart)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

        '''<summary>
        '''Serializes current Bom object into a file
        '''</summary>
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                ' Turns any exception from the throwing overload into a False result.
                SaveToFile(fileName, encoding)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            Return SaveToFile(fileName, System.Text.Encoding.BigEndianUnicode, exception)
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            SaveToFile(fileName, System.Text.Encoding.BigEndianUnicode)
        End Sub

        Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
            Dim sw As StreamWriter = Nothing
            Try
                ' The XML text is built before the file is opened, so an existing file is kept if
                ' serialization throws.
                Dim xml As String = Serialize(encoding)
                ' Overwrites rather than appends, and starts the file with the encoding's
                ' preamble.
                sw = New StreamWriter(fileName, False, encoding)
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If sw IsNot Nothing Then sw.Dispose()
            End Try
        End Sub

        '''<summary>
        '''Deserializes workflow markup from file into an Bom object
        '''</summary>
        '''<param name="fileName">full path of input xml file</param>
        '''<param name="obj">Output Bom object</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can deserialize and load file; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As BomExternalMainNameExternalGroupNamePart, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                ' Wraps the throwing overload; a missing file, a read error or invalid XML all
                ' give False.
                obj = LoadFromFile(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As BomExternalMainNameExternalGroupNamePart, ByRef exception As Exception) As Boolean
            Return LoadFromFile(fileName, System.Text.Encoding.BigEndianUnicode, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As BomExternalMainNameExternalGroupNamePart) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As BomExternalMainNameExternalGroupNamePart
            Return LoadFromFile(fileName, System.Text.Encoding.BigEndianUnicode)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As BomExternalMainNameExternalGroupNamePart
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' FileMode.Open throws when the file does not exist; the Boolean overloads report
                ' that as False.
                fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                ' A byte order mark in the file takes precedence over the encoding argument when
                ' the bytes are decoded.
                sr = New System.IO.StreamReader(fs, encoding)
                Dim xml As String = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                ' Parsing starts only after the reader and the file stream are closed.
                Return Deserialize(xml)
            Finally
                If fs IsNot Nothing Then fs.Dispose()
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

#End Region
    End Class

End Namespace
