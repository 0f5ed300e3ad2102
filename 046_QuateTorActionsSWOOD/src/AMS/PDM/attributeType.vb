' Converts a single name/value pair to and from XML with XmlSerializer, as a string or as a file.
' Serialize writes the object into a memory buffer and reads it back as text. Save calls Serialize
' and writes that text to disk, and Load reads a file's text and passes it to Deserialize. One
' serializer is built on first use and shared by every instance. The Boolean Deserialize, Save and
' Load overloads wrap the throwing ones: they return False and can hand back the caught exception
' through a ByRef argument.
Imports System.IO
Imports System.Xml.Serialization

Namespace AMS.PDM

    <Serializable(),
     System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.4084.0"),
     System.ComponentModel.DesignerCategory("code"),
     XmlRoot([Namespace]:="", IsNullable:=True)>
    Public Class attributeType

        Private nameField As String

        Private valueField As String

        ''' <summary>
        ''' Holds the serializer for this type. The Serializer property fills it on first access,
        ''' and every later call reuses it instead of building a new XmlSerializer.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Written as an attribute of the root element rather than as a child element, e.g.
        ''' &lt;attributeType name="..." value="..." /&gt;. A Nothing value leaves the attribute
        ''' out.
        ''' </summary>
        <XmlAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        <XmlAttribute()>
        Public Property value() As String
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As String)
                Me.valueField = value
            End Set
        End Property

        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                ' Only the first call builds the serializer; every later call returns the same
                ' instance.
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(attributeType))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' The encoding goes into the writer settings, so it sets both the encoding named in the
        ''' XML declaration and the bytes written to the buffer.
        ''' </summary>
        Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
            Dim reader As StreamReader = Nothing
            Dim stream As MemoryStream = Nothing
            Try
                stream = New MemoryStream()
                Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
                settings.Encoding = encoding
                Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stream, settings)
                Serializer.Serialize(writer, Me)
                ' Rewinds to the start. Without this, ReadToEnd would begin after the written data
                ' and return an empty string.
                stream.Seek(0, SeekOrigin.Begin)
                ' Uses the StreamReader's default decoding, which detects and skips a byte-order
                ' mark if the writer emitted one.
                reader = New StreamReader(stream)
                Return reader.ReadToEnd()
            Finally
                ' The reader is disposed before the stream it wraps. Disposing the stream
                ' afterwards has no further effect.
                If (reader IsNot Nothing) Then
                    reader.Dispose()
                End If
                If (stream IsNot Nothing) Then
                    stream.Dispose()
                End If
            End Try
        End Function

        Public Overridable Function Serialize() As String
            Return Serialize(System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Both ByRef outputs are cleared first. On failure obj stays Nothing, exception holds the
        ''' cause and the result is False.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As attributeType, ByRef exception As System.Exception) As Boolean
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
        ''' Same as the overload above, but the exception is discarded, so the caller learns only
        ''' success or failure.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As attributeType) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Parses through an XmlReader. Malformed XML, or a root element other than attributeType,
        ''' makes the serializer throw; the Boolean overloads catch that.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As attributeType
            Dim reader As StringReader = Nothing
            Try
                reader = New StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)), attributeType)
            Finally
                If (reader IsNot Nothing) Then
                    reader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Turns any failure into False plus the exception, e.g. when the target directory does not
        ''' exist.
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
        ''' The whole XML string is built before the file is opened, so a serialization error leaves
        ''' an existing file untouched. The file is then overwritten (append False) in the same
        ''' encoding the declaration names, and WriteLine adds a trailing line break.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
            Dim writer As StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize(encoding)
                writer = New StreamWriter(fileName, False, encoding)
                writer.WriteLine(xmlString)
                writer.Close()
            Finally
                If (writer IsNot Nothing) Then
                    writer.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Same pattern as the Deserialize wrapper: obj stays Nothing when the file cannot be
        ''' opened, read or parsed.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As attributeType, ByRef exception As System.Exception) As Boolean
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

        Public Shared Function Load(ByVal fileName As String, ByRef obj As attributeType, ByRef exception As System.Exception) As Boolean
            Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Shared Function Load(ByVal fileName As String, ByRef obj As attributeType) As Boolean
            Dim exception As System.Exception = Nothing
            Return Load(fileName, obj, exception)
        End Function

        Public Shared Function Load(ByVal fileName As String) As attributeType
            Return Load(fileName, System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Opens the file read-only, and a missing file throws. It decodes the text with the given
        ''' encoding before deserializing. Passing the encoding Save used reads the bytes back as
        ''' they were written.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As attributeType
            Dim stream As FileStream = Nothing
            Dim reader As StreamReader = Nothing
            Try
                stream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                reader = New StreamReader(stream, encoding)
                Dim xmlString As String = reader.ReadToEnd()
                ' Closes both objects before deserializing so the file is released early. The
                ' Dispose calls in Finally only matter when an exception skips this step.
                reader.Close()
                stream.Close()
                Return Deserialize(xmlString)
            Finally
                If (stream IsNot Nothing) Then
                    stream.Dispose()
                End If
                If (reader IsNot Nothing) Then
                    reader.Dispose()
                End If
            End Try
        End Function

    End Class

End Namespace
