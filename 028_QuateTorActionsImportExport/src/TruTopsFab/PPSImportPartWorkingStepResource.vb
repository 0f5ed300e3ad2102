' Holds one resource entry of a part's working step as five text values and converts it to and
' from XML with the .NET XmlSerializer. The string, file and try-style entry points all funnel
' into three core routines: Serialize(encoding) writes the object through one shared serializer,
' Deserialize(xml) reads it back, and Save and Load wrap those two around a file. Overloads
' without an encoding use UTF-8. The Boolean overloads catch any exception, return False and hand
' the exception back through a ByRef parameter instead of throwing.
Imports System.Xml.Serialization

Namespace TruTopsFab

    ''' <summary>
    ''' AnonymousType:=True tells XmlSerializer that this type has no named schema type of its own
    ''' and is defined inline inside the element that contains it, here a working step's resource
    ''' list.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"), _
     System.SerializableAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class PPSImportPartWorkingStepResource

        ''' <summary>
        ''' All five values are kept as strings, so Quantity and PositionNo are written exactly as
        ''' given; nothing here parses, validates or trims them, and a field left as Nothing is
        ''' omitted from the XML.
        ''' </summary>
        Private articleNoField As String

        Private materialField As String

        Private quantityField As String

        Private unitOfQuantityField As String

        Private positionNoField As String

        Public Property ArticleNo() As String
            Get
                Return Me.articleNoField
            End Get
            Set(ByVal value As String)
                Me.articleNoField = value
            End Set
        End Property

        Public Property Material() As String
            Get
                Return Me.materialField
            End Get
            Set(ByVal value As String)
                Me.materialField = value
            End Set
        End Property

        Public Property Quantity() As String
            Get
                Return Me.quantityField
            End Get
            Set(ByVal value As String)
                Me.quantityField = value
            End Set
        End Property

        Public Property UnitOfQuantity() As String
            Get
                Return Me.unitOfQuantityField
            End Get
            Set(ByVal value As String)
                Me.unitOfQuantityField = value
            End Set
        End Property

        Public Property PositionNo() As String
            Get
                Return Me.positionNoField
            End Get
            Set(ByVal value As String)
                Me.positionNoField = value
            End Set
        End Property

        ' Serializer that serializes/deserializes this class.
#Region "Serialization"

        ''' <summary>
        ''' Built on first use and then shared by every instance and every call, because
        ''' constructing an XmlSerializer is costly; it stays Nothing until Serializer is first
        ''' read.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(PPSImportPartWorkingStepResource))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current PPSImportPartWorkingStepResource object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
            Dim stringReader As System.IO.StreamReader = Nothing
            Dim memoryStream As System.IO.MemoryStream = Nothing

            Try
                memoryStream = New System.IO.MemoryStream()
                ' The XML is written into memory rather than straight to a string so that the XML
                ' declaration names the chosen encoding; settings.Encoding controls both the bytes
                ' and that declaration.
                Dim settings As New System.Xml.XmlWriterSettings
                settings.Encoding = encoding
                ' create an XmlWriter using a MemoryStream
                Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, settings)

                ' serialize the object
                Serializer.Serialize(xmlWriter, Me)

                ' get the serialized object
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
                ' StreamReader decodes with the given encoding unless a byte-order mark says
                ' otherwise.
                stringReader = New System.IO.StreamReader(memoryStream, encoding)

                ' ReadToEnd sees the XML only because of the rewind above; without it the stream
                ' sits at its end after writing and the result would be an empty string.
                Return stringReader.ReadToEnd()
            Finally
                ' Disposing the reader also closes the memory stream, which makes the second
                ' Dispose below harmless; that second Dispose still releases the stream when
                ' serialization threw before the reader was created.
                If Not stringReader Is Nothing Then
                    stringReader.Dispose()
                End If

                If Not memoryStream Is Nothing Then
                    memoryStream.Dispose()
                End If
            End Try
        End Function
        ''' <summary>
        ''' Serializes current PPSImportPartWorkingStepResource object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            ' Same as Serialize(encoding) with UTF-8, so the result declares encoding utf-8.
            Return Me.Serialize(System.Text.Encoding.UTF8)
        End Function
        ''' <summary>
        ''' Both outputs are cleared first, so on failure obj is Nothing and exception holds
        ''' whatever Deserialize(xml) threw; on success exception stays Nothing.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As PPSImportPartWorkingStepResource, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = PPSImportPartWorkingStepResource.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Same as the overload above, but the exception is discarded; callers learn only success
        ''' or failure.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As PPSImportPartWorkingStepResource) As Boolean
            Dim exception As System.Exception = Nothing
            Return PPSImportPartWorkingStepResource.Deserialize(xml, obj, exception)
        End Function
        ''' <summary>
        ''' Deserializes workflow markup into a PPSImportPartWorkingStepResource object
        ''' </summary>
        ''' <returns>PPSImportPartWorkingStepResource object</returns>
        Public Shared Function Deserialize(ByVal xml As String) As PPSImportPartWorkingStepResource
            Dim xmlReader As System.IO.StringReader = Nothing
            Try
                xmlReader = New System.IO.StringReader(xml)
                ' Malformed XML, or a root element the serializer does not expect, raises an
                ' exception to the caller; a Nothing xml already fails in the StringReader
                ' constructor.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(xmlReader)), PPSImportPartWorkingStepResource)

            Finally
                If Not xmlReader Is Nothing Then
                    xmlReader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Returns True only after Save(fileName, encoding) has finished; otherwise it returns
        ''' False with the caught exception instead of throwing.
        ''' </summary>
        Public Overridable Function Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Me.Save(fileName, encoding)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Uses UTF-8 when no encoding is given.
        ''' </summary>
        Public Overridable Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            Return Me.Save(fileName, System.Text.Encoding.UTF8, exception)
        End Function
        Public Overridable Sub Save(ByVal fileName As String)
            Me.Save(fileName, System.Text.Encoding.UTF8)
        End Sub
        Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
            Dim streamWriter As System.IO.StreamWriter = Nothing
            Try
                ' The object is serialized in full before the file is opened, so a serialization
                ' error leaves any existing file at fileName untouched.
                Dim xml As String = Me.Serialize(encoding)
                ' The file is written in the given encoding, the one its declaration names, and
                ' overwritten, never appended. WriteLine adds a line break after the document.
                streamWriter = New System.IO.StreamWriter(fileName, False, encoding)
                streamWriter.WriteLine(xml)
                ' Close flushes the text to disk. The Finally block still disposes the writer when
                ' WriteLine throws, and a Dispose after Close has no further effect.
                streamWriter.Close()
            Finally
                If Not streamWriter Is Nothing Then
                    streamWriter.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' obj is cleared first and set only if reading and parsing both succeed; any exception is
        ''' handed back instead of thrown.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As PPSImportPartWorkingStepResource, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = PPSImportPartWorkingStepResource.Load(fileName, encoding)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Overloads without an encoding default to UTF-8; the one without an exception parameter
        ''' discards it.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByRef obj As PPSImportPartWorkingStepResource, ByRef exception As System.Exception) As Boolean
            Return PPSImportPartWorkingStepResource.Load(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function
        Public Shared Function Load(ByVal fileName As String, ByRef obj As PPSImportPartWorkingStepResource) As Boolean
            Dim exception As System.Exception = Nothing
            Return PPSImportPartWorkingStepResource.Load(fileName, obj, exception)
        End Function
        Public Shared Function Load(ByVal fileName As String) As PPSImportPartWorkingStepResource
            Return PPSImportPartWorkingStepResource.Load(fileName, System.Text.Encoding.UTF8)
        End Function
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As PPSImportPartWorkingStepResource
            Dim file As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                ' FileMode.Open requires the file to exist, so a missing file throws here;
                ' read-only access suffices because the text is read once into memory.
                file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                sr = New System.IO.StreamReader(file, encoding)
                Dim xmlString As String = sr.ReadToEnd()
                ' Reader and file are closed before parsing, so the file is no longer held open
                ' while the XML is deserialized; the Finally block covers the case where reading
                ' throws.
                sr.Close()
                file.Close()
                Return PPSImportPartWorkingStepResource.Deserialize(xmlString)
            Finally
                If Not file Is Nothing Then
                    file.Dispose()
                End If
                If Not sr Is Nothing Then
                    sr.Dispose()
                End If
            End Try
        End Function
#End Region
    End Class

End Namespace
