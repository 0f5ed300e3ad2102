Imports QuateTor.Interfaces

Namespace LANDETRA_Part
    ''' <summary>
    ''' Root record of a part export: an xml element in no namespace holding repeated part
    ''' elements plus version and encoding attributes. Each throwing method below has Boolean
    ''' forms that catch any exception and report it through an out parameter instead.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)>
    Public Class xml

        Private partField As List(Of xmlPart)

        Private versionField As Decimal

        Private encodingField As String

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Public Sub New()
            MyBase.New()
            ' Starting with an empty list means a document with no part elements leaves Part
            ' empty rather than Nothing.
            Me.partField = New List(Of xmlPart)
        End Sub

        ''' <summary>
        ''' With IsNullable False, a Nothing entry in the list writes no element. Setting Part
        ''' to Nothing writes no part elements at all.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("part", IsNullable:=False)>
        Public Property Part() As List(Of xmlPart)
            Get
                Return Me.partField
            End Get
            Set
                Me.partField = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal is a value type, so this attribute is always written, as version="0" when
        ''' never set, and a document without it reads back as 0. The serializer formats it with
        ''' the invariant culture, so 1.5 is written as "1.5" on every machine.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property version() As Decimal
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property

        ''' <summary>
        ''' A plain attribute on the root element. It is separate from the encoding in the XML
        ''' declaration and from the encoding parameters of the methods below.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property encoding() As String
            Get
                Return Me.encodingField
            End Get
            Set
                Me.encodingField = value
            End Set
        End Property

        '''<summary>
        '''  Represents the XmlSerializer used in XML de/serialization.
        '''  </summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                ' Built on first use and reused afterwards, since constructing an
                ' XmlSerializer is costly. Two threads arriving together may each build one;
                ' the later assignment wins, and both instances behave alike.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(xml))
                End If
                Return sSerializer
            End Get
        End Property


        '''<summary>
        '''  Serializes current xml object into an XML document
        '''  </summary>
        '''<returns>string XML value</returns>
        Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String

            Dim xmlString As String = Nothing
            Dim sReader As System.IO.StreamReader = Nothing
            Dim sStream As System.IO.MemoryStream = Nothing

            Try
                sStream = New System.IO.MemoryStream
                Dim xws As New System.Xml.XmlWriterSettings
                ' This sets both the bytes the writer produces and the encoding named in the
                ' XML declaration at the top of the result. The parameter shadows the encoding
                ' property of this class, so inside this method the name means the argument,
                ' not the root attribute.
                xws.Encoding = encoding

                Dim xtw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sStream, xws)
                Serializer.Serialize(xtw, Me)

                sStream.Seek(0, System.IO.SeekOrigin.Begin)
                ' The reader follows a byte order mark written by the XmlWriter and otherwise
                ' decodes with the same encoding the writer used.
                sReader = New System.IO.StreamReader(sStream, encoding)
                xmlString = sReader.ReadToEnd
            Finally
                ' Disposing the reader also closes the memory stream, and the second Dispose
                ' on the stream is allowed.
                If sReader IsNot Nothing Then sReader.Dispose()
                If sStream IsNot Nothing Then sStream.Dispose()
            End Try
            Return xmlString

        End Function


        '''<summary>
        '''  Serializes current xml object into an XML document
        '''  </summary>
        '''<returns>string XML value</returns>
        Public Overridable Overloads Function Serialize() As String

            ' Encoding.Default is the system ANSI code page on .NET Framework, so the bytes
            ' and declared encoding depend on the machine's regional settings.
            Return Me.Serialize(System.Text.Encoding.Default)

        End Function


        '''<summary>
        '''  Deserializes workflow markup into an xml object
        '''  </summary>
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output xml object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this xml object can be deserialized</returns>
        Public Shared Function Deserialize(ByVal xml As String, <System.Runtime.InteropServices.Out()> ByRef obj As xml, <System.Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            ' Both outputs are reset first, so after a failure obj is Nothing and exception
            ' holds the cause, and after success exception is Nothing.
            exception = Nothing
            obj = Nothing

            Try

                obj = Deserialize(xml)
                Return True

            Catch ex As System.Exception

                ' Every exception type ends here, including a Nothing argument and malformed
                ' or mismatched markup.
                exception = ex
                Return False

            End Try

        End Function

        '''<summary>
        '''  Deserializes xml markup into an xml object
        '''  </summary>
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output xml object</param>
        '''<returns>true if this xml object can be deserialized</returns>
        Public Shared Function Deserialize(ByVal xml As String, <System.Runtime.InteropServices.Out()> ByRef obj As xml) As Boolean

            Dim exception As System.Exception = Nothing
            ' The exception is dropped, so callers that need the reason use the three-argument
            ' form.
            Return Deserialize(xml, obj, exception)

        End Function

        Public Shared Function Deserialize(ByVal xml As String) As xml

            Dim sReader As System.IO.StringReader = Nothing
            Try
                ' A Nothing argument makes StringReader throw ArgumentNullException before
                ' sReader is set, so the Finally has nothing to dispose. The Boolean overloads
                ' turn that into a False result.
                sReader = New System.IO.StringReader(xml)
                ' An XmlReader over a TextReader ignores the encoding named in the XML
                ' declaration, so a string from Serialize with any encoding argument can be
                ' read here. The root must be an element named xml in no namespace, or the
                ' serializer throws InvalidOperationException. Unknown attributes and elements
                ' are skipped.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sReader)), xml)
            Finally
                If sReader IsNot Nothing Then sReader.Dispose()
            End Try

        End Function

        '''<summary>
        '''  Serializes current xml object into file
        '''  </summary>
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Overloads Function SaveToFile(ByVal fileName As String,
                        ByVal encoding As System.Text.Encoding,
                        <System.Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            ' The return value tells whether the file was written, and exception holds the
            ' cause when it was not.
            exception = Nothing

            Try
                SaveToFile(fileName, encoding)
                Return True
            Catch e As System.Exception
                exception = e
                Return False
            End Try

        End Function

        '''<summary>
        '''  Serializes current xml object into file
        '''  </summary>
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Overloads Function SaveToFile(ByVal fileName As String,
                        <System.Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            Return SaveToFile(fileName, System.Text.Encoding.Default, exception)

        End Function

        '''<summary>
        '''  Serializes current xml object into file
        '''  </summary>
        '''<param name="fileName">full path of outupt xml file</param>
        Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)

            ' Save and load both default to Encoding.Default, so the default overloads
            ' round-trip on machines sharing one code page.
            SaveToFile(fileName, System.Text.Encoding.Default)

        End Sub


        Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)

            Dim sw As System.IO.StreamWriter = Nothing

            Try
                ' Serialization runs before the file is opened, so a failure here leaves any
                ' existing file as it was.
                Dim xmlString As String = Me.Serialize(encoding)

                ' Append is False, so an existing file is replaced. The writer uses the same
                ' encoding the XML declaration names and writes that encoding's byte order
                ' mark first when it has one.
                sw = New System.IO.StreamWriter(fileName, False, encoding)
                ' The cut matches only this exact text: a leading space, the xsd declaration,
                ' one space, then the xsi declaration, each in double quotes. If the
                ' serializer writes the two declarations in the other order or with other
                ' spacing, Replace finds nothing and the file keeps both.
                Dim removeString As String = " xmlns:xsd=" & Chr(34) & "http://www.w3.org/2001/XMLSchema" & Chr(34) & " xmlns:xsi=" & Chr(34) & "http://www.w3.org/2001/XMLSchema-instance" & Chr(34)

                ' Reading the file back does not need these declarations unless some element
                ' carries an xsi: prefixed attribute.
                Dim xmlStringNew As String = xmlString.Replace(removeString, String.Empty)
                ' WriteLine adds a line break after the root end tag. The loaders read it back
                ' as trailing whitespace.
                sw.WriteLine(xmlStringNew)
                sw.Close()

            Finally

                If sw IsNot Nothing Then sw.Dispose()

            End Try
        End Sub

        '''<summary>
        '''  Deserializes workflow markup into an xml object
        '''  </summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output xml object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this xml object can be deserialized</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String,
                        ByVal encoding As System.Text.Encoding,
                        <System.Runtime.InteropServices.Out()> ByRef obj As xml,
                        <System.Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            exception = Nothing
            ' Both outputs are reset first, so a failed load leaves obj Nothing and exception
            ' set.
            obj = Nothing

            Try
                obj = LoadFromFile(fileName, encoding)
                Return True

            Catch ex As System.Exception

                exception = ex
                Return False

            End Try

        End Function

        '''<summary>
        '''  Deserializes workflow markup into an xml object
        '''  </summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output xml object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this xml object can be deserialized</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String,
                        <System.Runtime.InteropServices.Out()> ByRef obj As xml,
                        <System.Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            Return LoadFromFile(fileName, System.Text.Encoding.Default, obj, exception)

        End Function

        '''<summary>
        '''  Deserializes workflow markup into an xml object
        '''  </summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output xml object</param>
        '''<returns>true if this xml object can be deserialized</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String,
                        <System.Runtime.InteropServices.Out()> ByRef obj As xml) As Boolean

            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)

        End Function

        '''<summary>
        '''  Deserializes xml markup from file into an xml object
        '''  </summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<returns>xml object</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String) As xml

            ' Matches the SaveToFile default, so a file saved with the default overloads loads
            ' with this one.
            Return LoadFromFile(fileName, System.Text.Encoding.Default)

        End Function


        '''<summary>
        '''  Deserializes xml markup from file into an xml object
        '''  </summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<returns>xml object</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As xml

            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing

            Try
                ' FileMode.Open requires an existing file. A missing one throws
                ' FileNotFoundException, which the Boolean overloads catch.
                fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                ' This constructor also detects byte order marks. A file that starts with one
                ' is decoded by the mark, and the encoding argument applies only to files
                ' without one.
                sr = New System.IO.StreamReader(fs, encoding)

                ' The whole file is read into memory before parsing starts.
                Dim xmlString As String = sr.ReadToEnd()
                sr.Close()
                ' Closing sr already closes fs. The Finally disposes both again, which these
                ' types allow.
                fs.Close()

                Return Deserialize(xmlString)

            Finally

                If fs IsNot Nothing Then fs.Dispose()
                If sr IsNot Nothing Then sr.Dispose()
            End Try

        End Function


    End Class

    ''' <summary>
    ''' One part element holding a list of property children, used as the item type of xml.Part.
    ''' With no XmlRoot attribute, a standalone document has its root named after the class,
    ''' xmlPart, not part, so a part element cut from an xml file does not load here unchanged.
    ''' </summary>
    <Serializable(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class xmlPart

        Private partField As List(Of xmlPartProperty)

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Public Sub New()
            MyBase.New()
            ' Starting with an empty list means a part element with no property children
            ' leaves PartProperty empty rather than Nothing.
            Me.partField = New List(Of xmlPartProperty)
        End Sub

        ''' <summary>
        ''' Each item is written as a property element. With IsNullable False, a Nothing entry
        ''' writes none.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("property", GetType(xmlPartProperty), IsNullable:=False)> _
        Public Property PartProperty() As List(Of xmlPartProperty)
            Get
                Return Me.partField
            End Get
            Set(ByVal value As List(Of xmlPartProperty))
                Me.partField = value
            End Set
        End Property

        '''<summary>
        '''  Represents the XmlSerializer used in XML de/serialization.
        '''  </summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                ' Built on first use and reused afterwards. Two threads arriving together may
                ' each build one, and either serves.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(xmlPart))
                End If
                Return sSerializer
            End Get
        End Property


        '''<summary>
        '''  Serializes current xmlPart object into an XML document
        '''  </summary>
        '''<returns>string XML value</returns>
        Public Overridable Overloads Function Serialize() As String

            Dim xmlString As String = Nothing
            Dim sReader As System.IO.StreamReader = Nothing
            Dim sStream As System.IO.MemoryStream = Nothing

            Try
                sStream = New System.IO.MemoryStream
                ' This overload takes no encoding. The serializer picks the stream encoding
                ' itself, and the reader below decodes by byte order mark or as UTF-8.
                Serializer.Serialize(sStream, Me)
                sStream.Seek(0, System.IO.SeekOrigin.Begin)
                sReader = New System.IO.StreamReader(sStream)
                xmlString = sReader.ReadToEnd
            Finally
                If sReader IsNot Nothing Then sReader.Dispose()
                If sStream IsNot Nothing Then sStream.Dispose()
            End Try
            Return xmlString

        End Function


        '''<summary>
        '''  Deserializes workflow markup into an xmlPart object
        '''  </summary>
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output xmlPart object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this xmlPart object can be deserialized</returns>
        Public Shared Function Deserialize(ByVal xml As String, <System.Runtime.InteropServices.Out()> ByRef obj As xmlPart, <System.Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            ' Both outputs are reset first, so a failed parse leaves obj Nothing and exception
            ' set.
            exception = Nothing
            obj = Nothing

            Try

                obj = xmlPart.Deserialize(xml)
                Return True

            Catch ex As System.Exception

                exception = ex
                Return False

            End Try

        End Function

        '''<summary>
        '''  Deserializes xml markup into an xmlPart object
        '''  </summary>
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output xmlPart object</param>
        '''<returns>true if this xmlPart object can be deserialized</returns>
        Public Shared Function Deserialize(ByVal xml As String, <System.Runtime.InteropServices.Out()> ByRef obj As xmlPart) As Boolean

            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)

        End Function

        Public Shared Function Deserialize(ByVal xml As String) As xmlPart

            Dim sReader As System.IO.StringReader = Nothing
            Try
                sReader = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sReader)), xmlPart)
            Finally
                If sReader IsNot Nothing Then sReader.Dispose()
            End Try

        End Function

        '''<summary>
        '''  Serializes current xmlPart object into file
        '''  </summary>
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Overloads Function SaveToFile(ByVal fileName As String, <System.Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            exception = Nothing

            Try
                SaveToFile(fileName)
                Return True
            Catch e As System.Exception
                exception = e
                Return False
            End Try

        End Function

        '''<summary>
        '''  Serializes current xmlPart object into file
        '''  </summary>
        '''<param name="fileName">full path of outupt xml file</param>
        Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)

            Dim sw As System.IO.StreamWriter = Nothing

            Try
                ' This class has only the parameterless Serialize. The written text therefore
                ' keeps its namespace declarations, unlike xml.SaveToFile.
                Dim xmlString As String = Me.Serialize

                Dim file As New System.IO.FileInfo(fileName)
                ' CreateText writes UTF-8 and replaces an existing file.
                sw = file.CreateText
                sw.WriteLine(xmlString)
                sw.Close()

            Finally

                If sw IsNot Nothing Then sw.Dispose()

            End Try
        End Sub

        '''<summary>
        '''  Deserializes workflow markup into an xmlPart object
        '''  </summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output xmlPart object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this xmlPart object can be deserialized</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, <System.Runtime.InteropServices.Out()> ByRef obj As xmlPart, <System.Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            ' Both outputs are reset first, so a failed load leaves obj Nothing and exception
            ' set.
            exception = Nothing
            obj = Nothing

            Try
                ' This class has no encoding overloads, so loading always goes through the
                ' UTF-8 or byte-order-mark reader.
                obj = xmlPart.LoadFromFile(fileName)
                Return True

            Catch ex As System.Exception

                exception = ex
                Return False

            End Try

        End Function

        '''<summary>
        '''  Deserializes workflow markup into an xmlPart object
        '''  </summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output xmlPart object</param>
        '''<returns>true if this xmlPart object can be deserialized</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, <System.Runtime.InteropServices.Out()> ByRef obj As xmlPart) As Boolean

            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)

        End Function

        '''<summary>
        '''  Deserializes xml markup from file into an xmlPart object
        '''  </summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<returns>xmlPart object</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String) As xmlPart

            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing

            Try
                fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                ' No encoding is passed, so the file is decoded as UTF-8 unless it starts with
                ' a byte order mark, matching what SaveToFile writes.
                sr = New System.IO.StreamReader(fs)

                Dim xmlString As String = sr.ReadToEnd()
                sr.Close()
                fs.Close()

                Return Deserialize(xmlString)

            Finally

                If fs IsNot Nothing Then fs.Dispose()
                If sr IsNot Nothing Then sr.Dispose()
            End Try

        End Function


    End Class

    ''' <summary>
    ''' One property element: the propertyIndex attribute plus the element text as Value. A
    ''' standalone document has its root named xmlPartProperty. There is no constructor, so both
    ''' fields start as Nothing.
    ''' </summary>
    <Serializable(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class xmlPartProperty

        Private propertyIndexField As String

        Private valueField As String

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        ''' <summary>
        ''' Kept as a string, so nothing checks that it holds a number. A Nothing value omits
        ''' the attribute, and a missing attribute reads back as Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property propertyIndex() As String
            Get
                Return Me.propertyIndexField
            End Get
            Set(ByVal value As String)
                Me.propertyIndexField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlText maps Value to the text content of the property element itself rather than to
        ''' a child element.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()> _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As String)
                Me.valueField = value
            End Set
        End Property

        '''<summary>
        '''  Represents the XmlSerializer used in XML de/serialization.
        '''  </summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                ' Built on first use and reused afterwards. Two threads arriving together may
                ' each build one, and either serves.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(xmlPartProperty))
                End If
                Return sSerializer
            End Get
        End Property


        '''<summary>
        '''  Serializes current xmlPartProperty object into an XML document
        '''  </summary>
        '''<returns>string XML value</returns>
        Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String

            Dim xmlString As String = Nothing
            Dim sReader As System.IO.StreamReader = Nothing
            Dim sStream As System.IO.MemoryStream = Nothing

            Try
                sStream = New System.IO.MemoryStream
                Dim xws As New System.Xml.XmlWriterSettings
                xws.Encoding = encoding

                Dim xtw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sStream, xws)
                Serializer.Serialize(xtw, Me)

                sStream.Seek(0, System.IO.SeekOrigin.Begin)
                sReader = New System.IO.StreamReader(sStream, encoding)
                xmlString = sReader.ReadToEnd
            Finally
                If sReader IsNot Nothing Then sReader.Dispose()
                If sStream IsNot Nothing Then sStream.Dispose()
            End Try
            Return xmlString

        End Function


        '''<summary>
        '''  Serializes current xmlPartProperty object into an XML document
        '''  </summary>
        '''<returns>string XML value</returns>
        Public Overridable Overloads Function Serialize() As String

            ' Encoding.Default is the system ANSI code page on .NET Framework, so the result
            ' depends on the machine's regional settings.
            Return Me.Serialize(System.Text.Encoding.Default)

        End Function


        '''<summary>
        '''  Deserializes workflow markup into an xmlPartProperty object
        '''  </summary>
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output xmlPartProperty object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this xmlPartProperty object can be deserialized</returns>
        Public Shared Function Deserialize(ByVal xml As String, <System.Runtime.InteropServices.Out()> ByRef obj As xmlPartProperty, <System.Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            exception = Nothing
            ' Both outputs are reset first, so a failed parse leaves obj Nothing and exception
            ' set.
            obj = Nothing

            Try

                obj = xmlPartProperty.Deserialize(xml)
                Return True

            Catch ex As System.Exception

                exception = ex
                Return False

            End Try

        End Function

        '''<summary>
        '''  Deserializes xml markup into an xmlPartProperty object
        '''  </summary>
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output xmlPartProperty object</param>
        '''<returns>true if this xmlPartProperty object can be deserialized</returns>
        Public Shared Function Deserialize(ByVal xml As String, <System.Runtime.InteropServices.Out()> ByRef obj As xmlPartProperty) As Boolean

            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)

        End Function

        Public Shared Function Deserialize(ByVal xml As String) As xmlPartProperty

            Dim sReader As System.IO.StringReader = Nothing
            Try
                sReader = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sReader)), xmlPartProperty)
            Finally
                If sReader IsNot Nothing Then sReader.Dispose()
            End Try

        End Function

        '''<summary>
        '''  Serializes current xmlPartProperty object into file
        '''  </summary>
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Overloads Function SaveToFile(ByVal fileName As String,
                        ByVal encoding As System.Text.Encoding,
                        <System.Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            exception = Nothing

            Try
                SaveToFile(fileName, encoding)
                Return True
            Catch e As System.Exception
                exception = e
                Return False
            End Try

        End Function

        '''<summary>
        '''  Serializes current xmlPartProperty object into file
        '''  </summary>
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Overloads Function SaveToFile(ByVal fileName As String, <System.Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            Return SaveToFile(fileName, System.Text.Encoding.Default, exception)

        End Function

        '''<summary>
        '''  Serializes current xmlPartProperty object into file
        '''  </summary>
        '''<param name="fileName">full path of outupt xml file</param>
        Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)

            SaveToFile(fileName, System.Text.Encoding.Default)

        End Sub


        Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)

            Dim sw As System.IO.StreamWriter = Nothing

            Try
                ' Serialization runs before the file is opened, so a failure here leaves any
                ' existing file as it was.
                Dim xmlString As String = Me.Serialize(encoding)

                sw = New System.IO.StreamWriter(fileName, False, encoding)
                sw.WriteLine(xmlString)
                sw.Close()

            Finally

                If sw IsNot Nothing Then sw.Dispose()

            End Try
        End Sub

        '''<summary>
        '''  Deserializes workflow markup into an xmlPartProperty object
        '''  </summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output xmlPartProperty object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this xmlPartProperty object can be deserialized</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String,
                        ByVal encoding As System.Text.Encoding, <System.Runtime.InteropServices.Out()> ByRef obj As xmlPartProperty,
                        <System.Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            exception = Nothing
            ' Both outputs are reset first, so a failed load leaves obj Nothing and exception
            ' set.
            obj = Nothing

            Try
                obj = xmlPartProperty.LoadFromFile(fileName, encoding)
                Return True

            Catch ex As System.Exception

                exception = ex
                Return False

            End Try

        End Function

        '''<summary>
        '''  Deserializes workflow markup into an xmlPartProperty object
        '''  </summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output xmlPartProperty object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this xmlPartProperty object can be deserialized</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, <System.Runtime.InteropServices.Out()> ByRef obj As xmlPartProperty, <System.Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            Return LoadFromFile(fileName, System.Text.Encoding.Default, obj, exception)

        End Function

        '''<summary>
        '''  Deserializes workflow markup into an xmlPartProperty object
        '''  </summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output xmlPartProperty object</param>
        '''<returns>true if this xmlPartProperty object can be deserialized</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, <System.Runtime.InteropServices.Out()> ByRef obj As xmlPartProperty) As Boolean

            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)

        End Function

        '''<summary>
        '''  Deserializes xml markup from file into an xmlPartProperty object
        '''  </summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<returns>xmlPartProperty object</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String) As xmlPartProperty

            ' Loading defaults to Encoding.Default, the same default used by the saving
            ' overloads.
            Return LoadFromFile(fileName, System.Text.Encoding.Default)

        End Function

        '''<summary>
        '''  Deserializes xml markup from file into an xmlPartProperty object
        '''  </summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<returns>xmlPartProperty object</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As xmlPartProperty

            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing

            Try
                fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                ' This constructor also detects byte order marks, so a marked file is decoded
                ' by its mark rather than by the encoding argument.
                sr = New System.IO.StreamReader(fs, encoding)

                Dim xmlString As String = sr.ReadToEnd()
                sr.Close()
                fs.Close()

                Return Deserialize(xmlString)

            Finally

                If fs IsNot Nothing Then fs.Dispose()
                If sr IsNot Nothing Then sr.Dispose()
            End Try

        End Function

    End Class
End Namespace

Namespace LANDETRA_BOM


    ''' <summary>
    ''' One part property in a BOM export, carried as four string attributes. A Nothing value
    ''' omits its attribute, and a missing attribute reads back as Nothing. A standalone
    ''' document has its root named after the class. Unlike the part classes, the default
    ''' overloads here use UTF-16 big-endian.
    ''' </summary>
    <Serializable(), _
      System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"), _
      System.ComponentModel.DesignerCategoryAttribute("code"), _
      System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class BomExternalMainNameExternalGroupNamePartProperty

        Private eplanPropertyDescriptorField As String

        Private userPropertyNameField As String

        Private propertyTypeField As String

        Private eplanPropertyValueField As String

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property EplanPropertyDescriptor() As String
            Get
                Return Me.eplanPropertyDescriptorField
            End Get
            Set(ByVal value As String)
                Me.eplanPropertyDescriptorField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property UserPropertyName() As String
            Get
                Return Me.userPropertyNameField
            End Get
            Set(ByVal value As String)
                Me.userPropertyNameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property PropertyType() As String
            Get
                Return Me.propertyTypeField
            End Get
            Set(ByVal value As String)
                Me.propertyTypeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property EplanPropertyValue() As String
            Get
                Return Me.eplanPropertyValueField
            End Get
            Set(ByVal value As String)
                Me.eplanPropertyValueField = value
            End Set
        End Property
#Region " XmlSerialization "

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
        '''<summary>
        '''  Represents a XmlSerializer
        '''</summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                ' Built on first use and reused afterwards. Two threads arriving together may
                ' each build one, and either serves.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(BomExternalMainNameExternalGroupNamePartProperty))
                End If
                Return sSerializer
            End Get
        End Property

        '''<summary>
        '''  Serializes current Object into an XML document
        '''  </summary>
        '''<returns>string XML value</returns>
        Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String

            Dim xmlString As String = Nothing
            Dim sReader As System.IO.StreamReader = Nothing
            Dim sStream As System.IO.MemoryStream = Nothing

            Try
                sStream = New System.IO.MemoryStream
                Dim xws As New System.Xml.XmlWriterSettings
                xws.Encoding = encoding

                Dim xtw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sStream, xws)
                Serializer.Serialize(xtw, Me)
                sStream.Seek(0, System.IO.SeekOrigin.Begin)
                sReader = New System.IO.StreamReader(sStream, encoding)
                xmlString = sReader.ReadToEnd
            Finally
                If sReader IsNot Nothing Then sReader.Dispose()
                If sStream IsNot Nothing Then sStream.Dispose()
            End Try
            Return xmlString

        End Function

        '''<summary>
        '''  Serializes current Object into an XML document
        '''  </summary>
        '''<returns>string XML value</returns>
        Public Overridable Overloads Function Serialize() As String

            ' BigEndianUnicode is UTF-16 with the high byte of each unit first. The XmlWriter
            ' puts its byte order mark before the text, and the reader inside Serialize
            ' depends on that mark to decode the result.
            Return Me.Serialize(System.Text.Encoding.BigEndianUnicode)

        End Function

        '''<summary>
        '''  Deserializes workflow markup into an BomExternalMainNameExternalGroupNamePartProperty object
        '''</summary>
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output BomExternalMainNameExternalGroupNamePartProperty object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>True if this BomExternalMainNameExternalGroupNamePartProperty object can be deserialized</returns>
        Public Shared Function Deserialize(ByVal xml As String,
                    <Runtime.InteropServices.Out()> ByRef obj As BomExternalMainNameExternalGroupNamePartProperty,
                    <Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            exception = Nothing
            ' Both outputs are reset first, so a failed parse leaves obj Nothing and exception
            ' set.
            obj = Nothing

            Try

                obj = Deserialize(xml)
                Return True

            Catch ex As System.Exception

                exception = ex
                Return False

            End Try

        End Function

        '''<summary>
        '''  Deserializes xml markup into an BomExternalMainNameExternalGroupNamePartProperty object
        '''</summary>
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output BomExternalMainNameExternalGroupNamePartProperty object</param>
        '''<returns>True if this BomExternalMainNameExternalGroupNamePartProperty object can be deserialized</returns>
        Public Shared Function Deserialize(ByVal xml As String,
                    <Runtime.InteropServices.Out()> ByRef obj As BomExternalMainNameExternalGroupNamePartProperty) As Boolean

            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)

        End Function

        Public Shared Function Deserialize(ByVal xml As String) As BomExternalMainNameExternalGroupNamePartProperty

            Dim sReader As System.IO.StringReader = Nothing
            Try
                sReader = New System.IO.StringReader(xml)
                ' The root element must carry the class name. Attributes are matched by name,
                ' and unknown ones are skipped.
                Return CType( _
                            Serializer.Deserialize(System.Xml.XmlReader.Create(sReader)), _
                            BomExternalMainNameExternalGroupNamePartProperty)
            Finally
                If sReader IsNot Nothing Then sReader.Dispose()
            End Try

        End Function

        '''<summary>
        '''  Serializes current BomExternalMainNameExternalGroupNamePartProperty object into file
        '''  </summary>
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>True if can serialize and save into file; otherwise, false</returns>
        Public Overridable Overloads Function SaveToFile(ByVal fileName As String,
                    ByVal encoding As System.Text.Encoding,
                    <Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            exception = Nothing

            Try
                SaveToFile(fileName, encoding)
                Return True
            Catch e As System.Exception
                exception = e
                Return False
            End Try

        End Function

        '''<summary>
        '''  Serializes current BomExternalMainNameExternalGroupNamePartProperty object into file
        '''  </summary>
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>True if can serialize and save into file; otherwise, false</returns>
        Public Overridable Overloads Function SaveToFile(ByVal fileName As String,
                    <Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            Return SaveToFile(fileName, System.Text.Encoding.BigEndianUnicode, exception)

        End Function

        '''<summary>
        '''  Serializes current BomExternalMainNameExternalGroupNamePartProperty object into file
        '''  </summary>
        '''<param name="fileName">full path of outupt xml file</param>
        Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)

            ' Save and load both default to BigEndianUnicode, so files written by the default
            ' overloads load with the default loaders.
            SaveToFile(fileName, System.Text.Encoding.BigEndianUnicode)

        End Sub


        Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)

            Dim sw As System.IO.StreamWriter = Nothing

            Try
                ' Serialization runs before the file is opened, so a failure here leaves any
                ' existing file as it was.
                Dim xmlString As String = Serialize(encoding)

                ' Append is False, so an existing file is replaced. The StreamWriter writes
                ' the encoding's byte order mark first when it has one.
                sw = New System.IO.StreamWriter(fileName, False, encoding)
                sw.WriteLine(xmlString)
                sw.Close()

            Finally

                If sw IsNot Nothing Then sw.Dispose()

            End Try
        End Sub

        '''<summary>
        '''  Deserializes workflow markup into an BomExternalMainNameExternalGroupNamePartProperty object
        '''</summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output BomExternalMainNameExternalGroupNamePartProperty object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>True if this BomExternalMainNameExternalGroupNamePartProperty object can be deserialized</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding,
                    <Runtime.InteropServices.Out()> ByRef obj As BomExternalMainNameExternalGroupNamePartProperty,
                    <Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            exception = Nothing
            ' Both outputs are reset first, so a failed load leaves obj Nothing and exception
            ' set.
            obj = Nothing

            Try
                obj = LoadFromFile(fileName, encoding)
                Return True

            Catch ex As System.Exception

                exception = ex
                Return False

            End Try

        End Function

        '''<summary>
        '''  Deserializes workflow markup into an BomExternalMainNameExternalGroupNamePartProperty object
        '''</summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output BomExternalMainNameExternalGroupNamePartProperty object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>True if this BomExternalMainNameExternalGroupNamePartProperty object can be deserialized</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String,
                    <Runtime.InteropServices.Out()> ByRef obj As BomExternalMainNameExternalGroupNamePartProperty,
                    <Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            Return LoadFromFile(fileName, System.Text.Encoding.BigEndianUnicode, obj, exception)

        End Function

        '''<summary>
        '''  Deserializes workflow markup into an BomExternalMainNameExternalGroupNamePartProperty object
        '''</summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output BomExternalMainNameExternalGroupNamePartProperty object</param>
        '''<returns>True if this BomExternalMainNameExternalGroupNamePartProperty object can be deserialized</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, <Runtime.InteropServices.Out()> ByRef obj As BomExternalMainNameExternalGroupNamePartProperty) As Boolean

            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)

        End Function

        '''<summary>
        '''  Deserializes xml markup from file into an BomExternalMainNameExternalGroupNamePartProperty object
        '''</summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<returns>BomExternalMainNameExternalGroupNamePartProperty object</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String) As BomExternalMainNameExternalGroupNamePartProperty

            ' Matches the SaveToFile default of BigEndianUnicode.
            Return LoadFromFile(fileName, System.Text.Encoding.BigEndianUnicode)

        End Function

        '''<summary>
        '''  Deserializes xml markup from file into an BomExternalMainNameExternalGroupNamePartProperty object
        '''</summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<returns>BomExternalMainNameExternalGroupNamePartProperty object</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As BomExternalMainNameExternalGroupNamePartProperty

            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing

            Try
                fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                ' This constructor also detects byte order marks, so a marked file is decoded
                ' by its mark rather than by the encoding argument.
                sr = New System.IO.StreamReader(fs, encoding)

                Dim xmlString As String = sr.ReadToEnd()
                sr.Close()
                fs.Close()

                Return Deserialize(xmlString)

            Finally

                If fs IsNot Nothing Then fs.Dispose()
                If sr IsNot Nothing Then sr.Dispose()
            End Try

        End Function

#End Region


    End Class

    ''' <summary>
    ''' Group entry of a BOM export with a single amount attribute. A standalone document has
    ''' its root named after the class.
    ''' </summary>
    <Serializable(), _
      System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"), _
      System.ComponentModel.DesignerCategoryAttribute("code"), _
      System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class BomExternalMainNameExternalGroupNameGroup

        Private amountField As Byte

        ''' <summary>
        ''' Byte limits amount to whole numbers from 0 to 255. For example, amount="255" loads,
        ''' while "256" or "2.5" makes Deserialize throw. As a value type it is always written,
        ''' as amount="0" when never set, and a document without the attribute reads back as 0.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property amount() As Byte
            Get
                Return Me.amountField
            End Get
            Set(ByVal value As Byte)
                Me.amountField = value
            End Set
        End Property
#Region " XmlSerialization "

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
        '''<summary>
        '''  Represents a XmlSerializer
        '''</summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                ' Built on first use and reused afterwards. Two threads arriving together may
                ' each build one, and either serves.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(BomExternalMainNameExternalGroupNameGroup))
                End If
                Return sSerializer
            End Get
        End Property

        '''<summary>
        '''  Serializes current Object into an XML document
        '''  </summary>
        '''<returns>string XML value</returns>
        Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String

            Dim xmlString As String = Nothing
            Dim sReader As System.IO.StreamReader = Nothing
            Dim sStream As System.IO.MemoryStream = Nothing

            Try
                sStream = New System.IO.MemoryStream
                Dim xws As New System.Xml.XmlWriterSettings
                xws.Encoding = encoding

                Dim xtw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sStream, xws)
                Serializer.Serialize(xtw, Me)
                sStream.Seek(0, System.IO.SeekOrigin.Begin)
                sReader = New System.IO.StreamReader(sStream, encoding)
                xmlString = sReader.ReadToEnd
            Finally
                If sReader IsNot Nothing Then sReader.Dispose()
                If sStream IsNot Nothing Then sStream.Dispose()
            End Try
            Return xmlString

        End Function

        '''<summary>
        '''  Serializes current Object into an XML document
        '''  </summary>
        '''<returns>string XML value</returns>
        Public Overridable Overloads Function Serialize() As String

            Return Me.Serialize(System.Text.Encoding.BigEndianUnicode)

        End Function

        '''<summary>
        '''  Deserializes workflow markup into an BomExternalMainNameExternalGroupNameGroup object
        '''</summary>
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output BomExternalMainNameExternalGroupNameGroup object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>True if this BomExternalMainNameExternalGroupNameGroup object can be deserialized</returns>
        Public Shared Function Deserialize(ByVal xml As String,
                    <Runtime.InteropServices.Out()> ByRef obj As BomExternalMainNameExternalGroupNameGroup,
                    <Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            exception = Nothing
            ' Both outputs are reset first, so a failed parse leaves obj Nothing and exception
            ' set.
            obj = Nothing

            Try

                obj = Deserialize(xml)
                Return True

            Catch ex As System.Exception

                exception = ex
                Return False

            End Try

        End Function

        '''<summary>
        '''  Deserializes xml markup into an BomExternalMainNameExternalGroupNameGroup object
        '''</summary>
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output BomExternalMainNameExternalGroupNameGroup object</param>
        '''<returns>True if this BomExternalMainNameExternalGroupNameGroup object can be deserialized</returns>
        Public Shared Function Deserialize(ByVal xml As String,
                    <Runtime.InteropServices.Out()> ByRef obj As BomExternalMainNameExternalGroupNameGroup) As Boolean

            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)

        End Function

        Public Shared Function Deserialize(ByVal xml As String) As BomExternalMainNameExternalGroupNameGroup

            Dim sReader As System.IO.StringReader = Nothing
            Try
                sReader = New System.IO.StringReader(xml)
                ' A value of amount outside the Byte range surfaces here as an
                ' InvalidOperationException.
                Return CType( _
                            Serializer.Deserialize(System.Xml.XmlReader.Create(sReader)), _
                            BomExternalMainNameExternalGroupNameGroup)
            Finally
                If sReader IsNot Nothing Then sReader.Dispose()
            End Try

        End Function

        '''<summary>
        '''  Serializes current BomExternalMainNameExternalGroupNameGroup object into file
        '''  </summary>
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>True if can serialize and save into file; otherwise, false</returns>
        Public Overridable Overloads Function SaveToFile(ByVal fileName As String,
                    ByVal encoding As System.Text.Encoding,
                    <Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            exception = Nothing

            Try
                SaveToFile(fileName, encoding)
                Return True
            Catch e As System.Exception
                exception = e
                Return False
            End Try

        End Function

        '''<summary>
        '''  Serializes current BomExternalMainNameExternalGroupNameGroup object into file
        '''  </summary>
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>True if can serialize and save into file; otherwise, false</returns>
        Public Overridable Overloads Function SaveToFile(ByVal fileName As String,
                    <Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            Return SaveToFile(fileName, System.Text.Encoding.BigEndianUnicode, exception)

        End Function

        '''<summary>
        '''  Serializes current BomExternalMainNameExternalGroupNameGroup object into file
        '''  </summary>
        '''<param name="fileName">full path of outupt xml file</param>
        Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)

            ' Save and load both default to BigEndianUnicode, so files written by the default
            ' overloads load with the default loaders.
            SaveToFile(fileName, System.Text.Encoding.BigEndianUnicode)

        End Sub


        Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)

            Dim sw As System.IO.StreamWriter = Nothing

            Try
                ' Serialization runs before the file is opened, so a failure here leaves any
                ' existing file as it was.
                Dim xmlString As String = Serialize(encoding)

                ' Append is False, so an existing file is replaced. The StreamWriter writes
                ' the encoding's byte order mark first when it has one.
                sw = New System.IO.StreamWriter(fileName, False, encoding)
                sw.WriteLine(xmlString)
                sw.Close()

            Finally

                If sw IsNot Nothing Then sw.Dispose()

            End Try
        End Sub

        '''<summary>
        '''  Deserializes workflow markup into an BomExternalMainNameExternalGroupNameGroup object
        '''</summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output BomExternalMainNameExternalGroupNameGroup object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>True if this BomExternalMainNameExternalGroupNameGroup object can be deserialized</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding,
                    <Runtime.InteropServices.Out()> ByRef obj As BomExternalMainNameExternalGroupNameGroup,
                    <Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            exception = Nothing
            ' Both outputs are reset first, so a failed load leaves obj Nothing and exception
            ' set.
            obj = Nothing

            Try
                obj = LoadFromFile(fileName, encoding)
                Return True

            Catch ex As System.Exception

                exception = ex
                Return False

            End Try

        End Function

        '''<summary>
        '''  Deserializes workflow markup into an BomExternalMainNameExternalGroupNameGroup object
        '''</summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output BomExternalMainNameExternalGroupNameGroup object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>True if this BomExternalMainNameExternalGroupNameGroup object can be deserialized</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String,
                    <Runtime.InteropServices.Out()> ByRef obj As BomExternalMainNameExternalGroupNameGroup,
                    <Runtime.InteropServices.Out()> ByRef exception As System.Exception) As Boolean

            Return LoadFromFile(fileName, System.Text.Encoding.BigEndianUnicode, obj, exception)

        End Function

        '''<summary>
        '''  Deserializes workflow markup into an BomExternalMainNameExternalGroupNameGroup object
        '''</summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output BomExternalMainNameExternalGroupNameGroup object</param>
        '''<returns>True if this BomExternalMainNameExternalGroupNameGroup object can be deserialized</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, <Runtime.InteropServices.Out()> ByRef obj As BomExternalMainNameExternalGroupNameGroup) As Boolean

            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)

        End Function

        '''<summary>
        '''  Deserializes xml markup from file into an BomExternalMainNameExternalGroupNameGroup object
        '''</summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<returns>BomExternalMainNameExternalGroupNameGroup object</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String) As BomExternalMainNameExternalGroupNameGroup

            ' Matches the SaveToFile default of BigEndianUnicode.
            Return LoadFromFile(fileName, System.Text.Encoding.BigEndianUnicode)

        End Function

        '''<summary>
        '''  Deserializes xml markup from file into an BomExternalMainNameExternalGroupNameGroup object
        '''</summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<returns>BomExternalMainNameExternalGroupNameGroup object</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As BomExternalMainNameExternalGroupNameGroup

            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing

            Try
                fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                ' This constructor also detects byte order marks, so a marked file is decoded
                ' by its mark rather than by the encoding argument.
                sr = New System.IO.StreamReader(fs, encoding)

                Dim xmlString As String = sr.ReadToEnd()
                sr.Close()
                fs.Close()

                Return Deserialize(xmlString)

            Finally

                If fs IsNot Nothing Then fs.Dispose()
                If sr IsNot Nothing Then sr.Dispose()
            End Try

        End Function

#End Region


    End Class


End Namespace
