' Maps a single Property element, with Name and Format attributes and the value as its text, to
' and from XML strings and files through XmlSerializer. Save and Load wrap Serialize and
' Deserialize, and the Boolean overloads wrap the throwing ones and return False with the caught
' exception. A serializer built once on first use is shared by all calls. The class has the same
' shape as the Property type in the BOM namespace but lives in its own namespace with its own
' serializer.
Option Strict On
Option Explicit On

Namespace ABAS.Part

    ''' <summary>
    ''' Root element Property with no namespace, e.g. &lt;Property Name="Length"
    ''' Format="mm"&gt;25&lt;/Property&gt;; attributes left as Nothing are not written.
    ''' </summary>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3190.0"),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)>
    Public Class [Property]
        Private nameField As String

        Private formatField As String

        Private valueField As String

        ''' <summary>
        ''' Lazily built and shared by all instances and shared methods of this class.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Public Sub New()
        End Sub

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
        ''' Element text, not an attribute.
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
                ' The first call creates the serializer, and later calls reuse it.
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

            Dim xml As String

            Dim streamReader As IO.StreamReader = Nothing
            Dim memoryStream As IO.MemoryStream = Nothing
            Try
                memoryStream = New IO.MemoryStream()
                Dim xmlWriterSettings As Xml.XmlWriterSettings = New Xml.XmlWriterSettings
                xmlWriterSettings.Encoding = encoding


                ' Default settings: the declaration plus a single-line element, in the chosen
                ' encoding.
                Dim xmlWriter As Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
                Serializer.Serialize(xmlWriter, Me)
                ' Rewind, or ReadToEnd would return an empty string.
                memoryStream.Seek(0, IO.SeekOrigin.Begin)

                ' A byte order mark at the start is recognised and kept out of the string.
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
        ''' Serializes current Property object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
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
            ' Both outputs are cleared so a failure leaves obj as Nothing.
            exception = Nothing
            obj = Nothing
            Try
                ' A Nothing string, malformed markup or a wrong root all end in the Catch and
                ' return False.
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
            End Try
            Return False
        End Function
        Public Shared Function Deserialize(
           ByVal xml As String,
           ByRef obj As [Property]) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As [Property]
            Dim stringReader As IO.StringReader = Nothing
            Try
                stringReader = New IO.StringReader(xml)
                ' Throws InvalidOperationException if the root is not Property without a namespace
                ' or the markup is malformed; the declared encoding is ignored when reading from a
                ' string.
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
            exception = Nothing
            Try
                ' File and serialization errors both land in the Catch below.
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
                ' Serialized before the file is opened, so an error leaves an existing file
                ' intact.
                Dim xml As String = Serialize(encoding)
                ' False overwrites the file rather than appending, creating it if missing.
                streamWriter = New IO.StreamWriter(fileName, False, encoding)
                ' Adds a newline after the closing tag.
                streamWriter.WriteLine(xml)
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
            exception = Nothing
            obj = Nothing
            Try
                ' A missing file or bad markup makes this return False with obj left as Nothing.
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
            Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function
        Public Shared Function Load(
           ByVal fileName As String,
           ByRef obj As [Property]) As Boolean
            Dim exception As Exception = Nothing
            Return Load(fileName, obj, exception)
        End Function
        Public Shared Function Load(ByVal fileName As String) As [Property]
            Return Load(fileName, System.Text.Encoding.UTF8)
        End Function
        Public Shared Function Load(
              ByVal fileName As String,
              ByVal encoding As System.Text.Encoding) As [Property]
            Dim file As IO.FileStream = Nothing
            Dim reader As IO.StreamReader = Nothing
            Try
                ' Throws FileNotFoundException if the file is missing.
                file = New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                ' A byte order mark overrides the given encoding.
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

End Namespace
