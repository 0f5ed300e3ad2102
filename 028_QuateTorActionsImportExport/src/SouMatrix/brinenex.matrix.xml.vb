' Turns a tree of named objects and fields into XML text and back, and saves and loads that text
' as files. An objectType carries name and id attributes, a list of fieldType children and a list
' of nested objectType children, so a document can nest to any depth. Each class lazily builds one
' shared XmlSerializer for its own type, and Serialize, Deserialize, Save and Load all go through
' it. Save turns the instance into text with Serialize and writes that text to a file, and Load
' reads the file's text and passes it to Deserialize. The overloads that return Boolean wrap the
' ones that throw and hand any error back through a ByRef exception argument, and UTF-8 is used
' when no encoding is given.
Namespace SouMatrix
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=true)>  _
Public Class objectType
    
    ''' <summary>
    ''' Written as repeated field elements placed directly under the object element, with no
    ''' wrapping list element. An empty list writes no field elements at all.
    ''' </summary>
    Private fieldField As System.Collections.Generic.List(Of fieldType)
    
    ''' <summary>
    ''' Nested child objects, each written as an object element with the same layout as its parent.
    ''' This is what lets the tree nest to any depth.
    ''' </summary>
    Private objectField As System.Collections.Generic.List(Of objectType)
    
    ''' <summary>
    ''' Written as an attribute of the element. When it is Nothing the attribute is left out of the
    ''' XML.
    ''' </summary>
    Private nameField As System.String
    
    Private idField As System.String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("field")>  _
    Public Property field() As System.Collections.Generic.List(Of fieldType)
        Get
            Return Me.fieldField
        End Get
        Set
            Me.fieldField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("object")>  _
    Public Property [object]() As System.Collections.Generic.List(Of objectType)
        Get
            Return Me.objectField
        End Get
        Set
            Me.objectField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property name() As System.String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property id() As System.String
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property
    ''' <summary>
    ''' Shared by every objectType instance and built on first use through Serializer, because
    ''' building an XmlSerializer for a type is costly.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    ''' <summary>
    ''' Both lists start out empty, so callers can Add to them at once without a Nothing check. The
    ''' properties can still be set to Nothing later.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.objectField = New System.Collections.Generic.List(Of objectType)
        Me.fieldField = New System.Collections.Generic.List(Of fieldType)
    End Sub

    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(objectType))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' The XmlWriter writes an XML declaration that names the given encoding, and writes the bytes
    ''' into the memory stream. Those bytes are then read back as a string.
    ''' </summary>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim xml As String = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream
            Dim writerSettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            writerSettings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, writerSettings)

            Serializer.Serialize(writer, Me)

            ' Rewinds to the start of the stream. Without this the reader would start at the end
            ' and ReadToEnd would return an empty string.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            ' The reader takes its encoding from the byte order mark the writer put out, and uses
            ' the given encoding when there is none.
            sr = New System.IO.StreamReader(ms, encoding)
            xml = sr.ReadToEnd()

        Finally
            ' If Serialize throws, this Finally block still releases both streams and the
            ' exception reaches the caller. Disposing the stream that the reader already closed
            ' has no further effect.
            If (Not (sr) Is Nothing) Then
                sr.Dispose()
            End If
            If (Not (ms) Is Nothing) Then
                ms.Dispose()
            End If
        End Try
        Return xml
    End Function

    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Never throws a parse error to the caller. On success it returns True with obj set, and on
    ''' failure it returns False with obj left as Nothing and exception holding the error.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As objectType, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as the overload above, but the error is thrown away and only the Boolean result tells
    ''' the caller whether parsing worked.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As objectType) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' The root element must be objectType, the type name, because the XmlRoot attribute gives no
    ''' element name. For example, &lt;objectType name="a"&gt;&lt;field
    ''' name="x"&gt;1&lt;/field&gt;&lt;object name="b"/&gt;&lt;/objectType&gt; gives one field and
    ''' one child object. Malformed XML, or a different root, makes XmlSerializer throw
    ''' InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As objectType
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), objectType)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Try-style wrapper around the Save overload that throws. Any error, such as a path that
    ''' cannot be written, comes back in exception and the result is False.
    ''' </summary>
    Public Overridable Function Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            Save(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Save(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Sub Save(ByVal fileName As String)
        Save(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Serialize runs before the file is opened, so a serialization error leaves an existing file
    ''' untouched. Passing False for append makes StreamWriter overwrite the file rather than add to
    ''' it.
    ''' </summary>
    Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            ' The file is written in the encoding passed, the one named in the declaration that
            ' Serialize writes. WriteLine also adds a line break after the XML.
            sw = New System.IO.StreamWriter(fileName, False, encoding)
            sw.WriteLine(xml)
            ' Close flushes the written text to disk. The Dispose in Finally also releases the
            ' file when WriteLine throws.
            sw.Close()
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Try-style load. A missing file, an unreadable file or bad XML all give False, with obj left
    ''' as Nothing.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As objectType, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Load(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Load(ByVal fileName As String, ByRef obj As objectType, ByRef exception As System.Exception) As Boolean
        Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function Load(ByVal fileName As String, ByRef obj As objectType) As Boolean
        Dim exception As System.Exception = Nothing
        Return Load(fileName, obj, exception)
    End Function

    Public Shared Function Load(ByVal fileName As String) As objectType
        Return Load(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' FileMode.Open throws FileNotFoundException when the file does not exist. StreamReader
    ''' prefers a byte order mark in the file over the encoding passed in. The trailing line break
    ''' that Save writes is whitespace after the root element, so it still parses.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As objectType
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(fs, encoding)

            Dim xml = sr.ReadToEnd()
            ' The file handle is released before parsing, so a slow or failing Deserialize does
            ' not keep the file open.
            sr.Close()
            fs.Close()

            Return Deserialize(xml)
        Finally
            ' Calling Dispose after Close has no further effect. This block exists for the path
            ' where opening or reading the file throws.
            If (Not (fs) Is Nothing) Then
                fs.Dispose()
            End If

            If (Not (sr) Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=true)>  _
Public Class fieldType
    
    ''' <summary>
    ''' Written as the name attribute of the field element.
    ''' </summary>
    Private nameField As System.String
    
    ''' <summary>
    ''' Written as the text content of the element, not as an attribute. For example, &lt;field
    ''' name="x"&gt;42&lt;/field&gt; gives name "x" and Value "42".
    ''' </summary>
    Private valueField As System.String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property name() As System.String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTextAttribute()>  _
    Public Property Value() As System.String
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property
    ''' <summary>
    ''' A separate serializer for fieldType on its own. Used alone, it expects and writes a root
    ''' element called fieldType, not the field name that objectType uses for its children. So a
    ''' field element copied out of an object's XML will not deserialize here as it stands.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(fieldType))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Works the same way as objectType.Serialize. The writer fills a memory stream, and the stream
    ''' is rewound and read back as a string in the given encoding.
    ''' </summary>
    Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim xml As String = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream
            Dim writerSettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            writerSettings.Encoding = encoding
            Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, writerSettings)

            Serializer.Serialize(writer, Me)

            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms, encoding)
            xml = sr.ReadToEnd()

        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose()
            End If
            If (Not (ms) Is Nothing) Then
                ms.Dispose()
            End If
        End Try
        Return xml
    End Function

    Public Overridable Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Try-style parse. It returns False with obj left as Nothing and the error in exception,
    ''' instead of throwing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As fieldType, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As fieldType) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Expects a fieldType root element. Bad XML or a different root makes XmlSerializer throw
    ''' InvalidOperationException, and a Nothing xml makes StringReader throw ArgumentNullException.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As fieldType
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), fieldType)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            Save(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return Save(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Sub Save(ByVal fileName As String)
        Save(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' The XML is built before the file is opened, so a serialization failure does not truncate an
    ''' existing file.
    ''' </summary>
    Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize(encoding)
            ' As in objectType, the file is written in the given encoding.
            sw = New System.IO.StreamWriter(fileName, False, encoding)
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Try-style load. Any error from opening, reading or parsing the file gives False, with obj
    ''' left as Nothing.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As fieldType, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Load(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Load(ByVal fileName As String, ByRef obj As fieldType, ByRef exception As System.Exception) As Boolean
        Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function Load(ByVal fileName As String, ByRef obj As fieldType) As Boolean
        Dim exception As System.Exception = Nothing
        Return Load(fileName, obj, exception)
    End Function

    Public Shared Function Load(ByVal fileName As String) As fieldType
        Return Load(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the whole file into a string and hands it to Deserialize. The stream is closed before
    ''' parsing, and a byte order mark in the file takes priority over the encoding given.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As fieldType
        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(fs, encoding)

            Dim xml = sr.ReadToEnd()
            sr.Close()
            fs.Close()

            Return Deserialize(xml)
        Finally
            If (Not (fs) Is Nothing) Then
                fs.Dispose()
            End If

            If (Not (sr) Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function
End Class

End Namespace
