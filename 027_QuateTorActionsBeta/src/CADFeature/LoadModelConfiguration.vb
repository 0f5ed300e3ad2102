' Maps an XML load-model configuration onto four serializable classes. A root
' LoadModelConfiguration holds one Version element and repeated Object elements, and each Object
' holds repeated Child elements plus its own attributes. Every class carries the same helpers:
' Serialize turns the instance into an XML string through a cached XmlSerializer, and Deserialize
' parses a string back. SaveToFile writes the Serialize output to disk, and LoadFromFile reads a
' whole file and passes its text to Deserialize. The ByRef overloads wrap the throwing versions,
' returning a Boolean and an out exception in place of a thrown error.
#Region " Imports "

Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

#End Region


Namespace CADFeature
    ''' <summary>
    ''' Root of the document. XmlRoot gives no element name, so the root element is named after the
    ''' class, and the empty namespace means no xmlns is needed. For example,
    ''' &lt;LoadModelConfiguration&gt;&lt;Version major="1" minor="2"/&gt;&lt;Object
    ''' elid="a"/&gt;&lt;Object elid="b"/&gt;&lt;/LoadModelConfiguration&gt; maps onto one Version
    ''' and a two-entry Object list.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute(“System.Xml”, “4.8.3752.0”),
                    System.SerializableAttribute(),
                    System.ComponentModel.DesignerCategoryAttribute(“code”),
                    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
                    System.Xml.Serialization.XmlRootAttribute(Namespace:="", IsNullable:=False)>
    Public Class LoadModelConfiguration

        ''' <summary>
        ''' Backing field for the single Version element; the constructor fills it, so a new
        ''' configuration writes a Version element even before any number is set.
        ''' </summary>
        Private versionField As QuateTor.Actions.Beta.CADFeature.Version

        ''' <summary>
        ''' Backing field for the repeated Object elements, kept in the order they appear in the
        ''' document.
        ''' </summary>
        Private objectField As List(Of QuateTor.Actions.Beta.CADFeature.Object)

        ''' <summary>
        ''' Both members are created up front, so callers can add objects or set version numbers on
        ''' a fresh instance without a null check.
        ''' </summary>
        Public Sub New()

            ' The serializer builds the instance through this constructor and then adds one entry
            ' per Object element to this list, so a document with no Object elements leaves it
            ' empty rather than Nothing.
            objectField = New List(Of QuateTor.Actions.Beta.CADFeature.Object)()

            ' If the parsed document has no Version element, this empty instance stays in place
            ' after deserialization.
            versionField = New QuateTor.Actions.Beta.CADFeature.Version()
        End Sub

        ''' <summary>
        ''' Maps to a child element named Version; the setter accepts Nothing, and a Nothing value
        ''' is simply left out when serializing.
        ''' </summary>
        Public Property Version() As QuateTor.Actions.Beta.CADFeature.Version
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlElement on a list writes each entry as a sibling &lt;Object&gt; element directly
        ''' under the root, with no wrapping collection element; three entries give three
        ''' consecutive Object elements. The brackets are needed because Object is a Visual Basic
        ''' keyword.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Object")>
        Public Property [Object]() As List(Of QuateTor.Actions.Beta.CADFeature.Object)
            Get
                Return Me.objectField
            End Get
            Set
                ' The setter replaces the whole list; assigning Nothing makes Serialize write no
                ' Object elements at all.
                Me.objectField = value
            End Set
        End Property

        ''' <summary>
        ''' Serializes current LoadModelConfiguration object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String

            ' Both are declared outside the Try, so the Finally block can dispose whichever were
            ' created before a failure.
            Dim streamReader As System.IO.StreamReader = Nothing
            Dim memoryStream As System.IO.MemoryStream = Nothing

            Try
                memoryStream = New System.IO.MemoryStream()
                ' The shared serializer writes the whole graph into the memory buffer as one
                ' complete XML document: the Version, every Object and every Child.
                Serializer.Serialize(memoryStream, Me)
                ' Writing leaves the position at the end of the buffer. Rewinding is what lets the
                ' reader see the text; without it, ReadToEnd would return an empty string.
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

                ' StreamReader decodes the buffered bytes as UTF-8 unless a byte order mark names
                ' another encoding.
                streamReader = New System.IO.StreamReader(memoryStream)
                Return streamReader.ReadToEnd()
            Finally

                ' The reader is disposed first. That also closes the memory stream it wraps, so
                ' the second Dispose below does no harm.
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If

                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose()
                End If

            End Try

        End Function


        ''' <summary>
        ''' Deserializes workflow markup into an LoadModelConfiguration object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output LoadModelConfiguration object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As QuateTor.Actions.Beta.CADFeature.LoadModelConfiguration, ByRef exception As System.Exception) As Boolean

            ' Outputs are cleared before the attempt. On failure, obj is Nothing and exception
            ' holds the cause; on success, exception stays Nothing.
            exception = Nothing
            obj = Nothing

            Try
                ' Any failure from the string overload is caught here instead of reaching the
                ' caller, including malformed XML or a root element with a different name.
                obj = LoadModelConfiguration.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function


        ''' <summary>
        ''' Deserializes workflow markup into an LoadModelConfiguration object
        ''' </summary>
        ''' <param name="xml">string markup to deserialize</param>
        ''' <param name="obj">Output LoadModelConfiguration object</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As QuateTor.Actions.Beta.CADFeature.LoadModelConfiguration) As Boolean
            ' The exception is captured in a local and thrown away, so callers of this overload
            ' learn only whether parsing worked.
            Dim exception As System.Exception = Nothing
            Return LoadModelConfiguration.Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(xml As String) As LoadModelConfiguration

            Dim stringReader As System.IO.StringReader = Nothing

            Try
                ' If xml is Nothing, the StringReader constructor throws ArgumentNullException,
                ' which the ByRef overloads turn into a False result.
                stringReader = New System.IO.StringReader(xml)
                ' XmlReader.Create lets the serializer read the string directly. The root must be
                ' LoadModelConfiguration in no namespace, or the serializer throws
                ' InvalidOperationException, which is also how parse errors surface, with the
                ' detail in its inner exception.
                Return CType(LoadModelConfiguration.Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), QuateTor.Actions.Beta.CADFeature.LoadModelConfiguration)
            Finally

                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose()
                End If

            End Try

        End Function

        ''' <summary>
        ''' Non-throwing form of SaveToFile: returns True after a successful write, or False with
        ''' the caught exception, covering both serialization and file errors.
        ''' </summary>
        Public Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing

            Try
                SaveToFile(fileName)
                Return True
            Catch e As System.Exception
                exception = e
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Serializes before opening the file, so a failure inside Serialize leaves any existing
        ''' file untouched.
        ''' </summary>
        Public Overridable Sub SaveToFile(fileName As String)

            Dim streamWriter As System.IO.StreamWriter = Nothing

            Try
                Dim xmlString As String = Serialize()
                Dim xmlFile As New System.IO.FileInfo(fileName)

                ' CreateText creates the file or overwrites an existing one and writes UTF-8 text;
                ' a missing directory or denied access throws here.
                streamWriter = xmlFile.CreateText()
                ' WriteLine adds a line break after the document, so the file ends with one
                ' newline more than the Serialize output; parsing on load ignores that trailing
                ' whitespace.
                streamWriter.WriteLine(xmlString)
                ' Close flushes the text to disk. The Dispose in Finally matters only when an
                ' exception skipped this line.
                streamWriter.Close()
            Finally

                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If

            End Try

        End Sub

        ''' <summary>
        ''' Load counterpart of the ByRef Deserialize: outputs are reset first, and any error
        ''' becomes False with the exception returned, such as a missing file or bad XML.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As QuateTor.Actions.Beta.CADFeature.LoadModelConfiguration, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function


        ''' <summary>
        ''' Discards the failure reason and reports only success or failure.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As QuateTor.Actions.Beta.CADFeature.LoadModelConfiguration) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' Reads the whole file into memory and parses it through Deserialize(String), so files and
        ''' strings share one parsing path and the same root element rules.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String) As LoadModelConfiguration

            Dim fileStream As System.IO.FileStream = Nothing
            Dim streamReader As System.IO.StreamReader = Nothing

            Try
                ' FileMode.Open requires the file to exist and throws FileNotFoundException
                ' otherwise; the file is opened for reading only.
                fileStream = New System.IO.FileStream(fileName,
              FileMode.Open, FileAccess.Read)

                ' Decodes as UTF-8 unless the file starts with a byte order mark for another
                ' encoding, which matches the UTF-8 text SaveToFile writes.
                streamReader = New System.IO.StreamReader(fileStream)

                Dim xmlString As String = streamReader.ReadToEnd()
                ' Both streams are closed before parsing, so the file is released while
                ' Deserialize runs. The Finally disposals then repeat harmlessly, or clean up
                ' after an early failure.
                streamReader.Close()
                fileStream.Close()

                Return LoadModelConfiguration.Deserialize(xmlString)

            Finally

                If (Not (fileStream) Is Nothing) Then
                    fileStream.Dispose()
                End If

                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If

            End Try

        End Function

        ''' <summary>
        ''' Shared by all instances and calls of this class; it starts as Nothing and is filled by
        ''' the Serializer property.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer


        ''' <summary>
        ''' Builds the XmlSerializer for this type on first use and returns the same one afterwards,
        ''' so the mapping is not rebuilt on every call. Every Serialize and Deserialize in the
        ''' class goes through here.
        ''' </summary>
        Private Shared ReadOnly Property Serializer As XmlSerializer

            Get
                If (LoadModelConfiguration.sSerializer Is Nothing) Then
                    LoadModelConfiguration.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(QuateTor.Actions.Beta.CADFeature.LoadModelConfiguration))
                End If
                Return LoadModelConfiguration.sSerializer
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Version element of the configuration, carrying two attributes. Serialized on its own, it
    ''' becomes a root element named Version, for example &lt;Version major="3" minor="1"/&gt;.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute(“System.Xml”, “4.8.3752.0”),
                        System.SerializableAttribute(),
                        System.ComponentModel.DesignerCategoryAttribute(“code”),
                        System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
                        System.Xml.Serialization.XmlRootAttribute(Namespace:="", IsNullable:=False)>
    Public Class Version

        ''' <summary>
        ''' There is no constructor, so both numbers start as Nothing and are left out of the output
        ''' until set.
        ''' </summary>
        Private majorField As String

        Private minorField As String

        ''' <summary>
        ''' The xs:integer data type is carried as a String, so the value stays text with no
        ''' conversion to a numeric type; major="12" round-trips as "12", and callers must parse it
        ''' themselves.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="integer")>
        Public Property major() As String
            Get
                Return Me.majorField
            End Get
            Set
                Me.majorField = value
            End Set
        End Property

        ''' <summary>
        ''' Same text form as major. The two values are independent, and nothing in these classes
        ''' compares or orders versions.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="integer")>
        Public Property minor() As String
            Get
                Return Me.minorField
            End Get
            Set
                Me.minorField = value
            End Set
        End Property

        ''' <summary>
        ''' Serializes current Version object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String

            ' Declared outside the Try so the Finally can release them even if serialization
            ' throws.
            Dim streamReader As System.IO.StreamReader = Nothing
            Dim memoryStream As System.IO.MemoryStream = Nothing

            Try
                memoryStream = New System.IO.MemoryStream()
                ' Produces a full document with Version as its root, not the nested element
                ' written inside a configuration.
                Serializer.Serialize(memoryStream, Me)
                ' Rewinds so ReadToEnd starts at the first byte written.
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

                streamReader = New System.IO.StreamReader(memoryStream)
                Return streamReader.ReadToEnd()
            Finally

                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If

                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose()
                End If

            End Try

        End Function


        ''' <summary>
        ''' Deserializes workflow markup into an Version object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output Version object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As QuateTor.Actions.Beta.CADFeature.Version, ByRef exception As System.Exception) As Boolean

            ' On failure obj stays Nothing, replacing any value the caller passed in.
            exception = Nothing
            obj = Nothing

            Try
                ' A document whose root is not Version, such as a whole configuration file, fails
                ' here and is reported as False.
                obj = Version.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function


        ''' <summary>
        ''' Deserializes workflow markup into an Version object
        ''' </summary>
        ''' <param name="xml">string markup to deserialize</param>
        ''' <param name="obj">Output Version object</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As QuateTor.Actions.Beta.CADFeature.Version) As Boolean
            ' The exception is dropped; only the Boolean reaches the caller.
            Dim exception As System.Exception = Nothing
            Return Version.Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(xml As String) As Version

            Dim stringReader As System.IO.StringReader = Nothing

            Try
                stringReader = New System.IO.StringReader(xml)
                ' Expects Version as the document root; absent attributes leave the matching
                ' property Nothing.
                Return CType(Version.Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), QuateTor.Actions.Beta.CADFeature.Version)
            Finally

                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose()
                End If

            End Try

        End Function

        ''' <summary>
        ''' Wraps the throwing SaveToFile, turning any error into False plus the exception.
        ''' </summary>
        Public Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing

            Try
                SaveToFile(fileName)
                Return True
            Catch e As System.Exception
                exception = e
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Writes a standalone Version document, overwriting any file already at fileName.
        ''' </summary>
        Public Overridable Sub SaveToFile(fileName As String)

            Dim streamWriter As System.IO.StreamWriter = Nothing

            Try
                Dim xmlString As String = Serialize()
                Dim xmlFile As New System.IO.FileInfo(fileName)

                streamWriter = xmlFile.CreateText()
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally

                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If

            End Try

        End Sub

        Public Shared Function LoadFromFile(fileName As String, ByRef obj As QuateTor.Actions.Beta.CADFeature.Version, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                ' Missing files and unparsable content both end up in the Catch below.
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function


        Public Shared Function LoadFromFile(fileName As String, ByRef obj As QuateTor.Actions.Beta.CADFeature.Version) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' Same read-everything-then-parse sequence as the root class, ending in
        ''' Version.Deserialize.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String) As Version

            Dim fileStream As System.IO.FileStream = Nothing
            Dim streamReader As System.IO.StreamReader = Nothing

            Try
                fileStream = New System.IO.FileStream(fileName,
              FileMode.Open, FileAccess.Read)

                streamReader = New System.IO.StreamReader(fileStream)

                Dim xmlString As String = streamReader.ReadToEnd()
                streamReader.Close()
                fileStream.Close()

                Return Version.Deserialize(xmlString)

            Finally

                If (Not (fileStream) Is Nothing) Then
                    fileStream.Dispose()
                End If

                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If

            End Try

        End Function

        ''' <summary>
        ''' Version keeps its own cached serializer, used only when a Version is serialized or
        ''' parsed as a standalone document.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer


        ''' <summary>
        ''' Lazily creates the Version serializer once and reuses it for every later call in this
        ''' class.
        ''' </summary>
        Private Shared ReadOnly Property Serializer As XmlSerializer

            Get
                If (Version.sSerializer Is Nothing) Then
                    Version.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(QuateTor.Actions.Beta.CADFeature.Version))
                End If
                Return Version.sSerializer
            End Get
        End Property

    End Class


    ''' <summary>
    ''' One Object element of the configuration: eight attributes plus repeated Child elements.
    ''' Serialized on its own, it uses Object as the root element name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute(“System.Xml”, “4.8.3752.0”),
                System.SerializableAttribute(),
                System.ComponentModel.DesignerCategoryAttribute(“code”),
                System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
                System.Xml.Serialization.XmlRootAttribute(Namespace:="", IsNullable:=False)>
    Public Class [Object]

        ''' <summary>
        ''' Child entries in document order. The constructor creates the list, so deserialization
        ''' appends to it, and an Object with no Child elements ends with an empty list.
        ''' </summary>
        Private childField As List(Of QuateTor.Actions.Beta.CADFeature.Child)

        Private elidField As String

        Private filenameField As String

        Private is_libraryField As Boolean

        Private load_modeField As String

        Private obj_typeField As String

        Private symbnameField As String

        Private symbversField As String

        Private sysidField As String

        ''' <summary>
        ''' Creating the list here lets callers add Child entries at once and keeps the Child
        ''' property from being Nothing after parsing.
        ''' </summary>
        Public Sub New()

            childField = New List(Of QuateTor.Actions.Beta.CADFeature.Child)()
        End Sub

        ''' <summary>
        ''' Each entry is written as a sibling &lt;Child&gt; element directly inside its Object;
        ''' &lt;Object elid="x"&gt;&lt;Child elid="y"/&gt;&lt;Child elid="z"/&gt;&lt;/Object&gt;
        ''' yields a two-entry list.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Child")>
        Public Property Child() As List(Of QuateTor.Actions.Beta.CADFeature.Child)
            Get
                Return Me.childField
            End Get
            Set
                Me.childField = value
            End Set
        End Property

        ''' <summary>
        ''' String attributes are written only when not Nothing, so an unset attribute is absent
        ''' from the output rather than empty.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property elid() As String
            Get
                Return Me.elidField
            End Get
            Set
                Me.elidField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property filename() As String
            Get
                Return Me.filenameField
            End Get
            Set
                Me.filenameField = value
            End Set
        End Property

        ''' <summary>
        ''' As a Boolean value type, is_library is written on every serialization, as true or false.
        ''' An absent attribute leaves it False, and the text is read as an XML boolean, so 1 and 0
        ''' are also accepted.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property is_library() As Boolean
            Get
                Return Me.is_libraryField
            End Get
            Set
                Me.is_libraryField = value
            End Set
        End Property

        ''' <summary>
        ''' load_mode is declared xs:integer but held as text, like the Version numbers, so no
        ''' numeric conversion or range check happens in these properties.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="integer")>
        Public Property load_mode() As String
            Get
                Return Me.load_modeField
            End Get
            Set
                Me.load_modeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property obj_type() As String
            Get
                Return Me.obj_typeField
            End Get
            Set
                Me.obj_typeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property symbname() As String
            Get
                Return Me.symbnameField
            End Get
            Set
                Me.symbnameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property symbvers() As String
            Get
                Return Me.symbversField
            End Get
            Set
                Me.symbversField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property sysid() As String
            Get
                Return Me.sysidField
            End Get
            Set
                Me.sysidField = value
            End Set
        End Property

        ''' <summary>
        ''' Serializes current Object object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String

            Dim streamReader As System.IO.StreamReader = Nothing
            Dim memoryStream As System.IO.MemoryStream = Nothing

            Try
                memoryStream = New System.IO.MemoryStream()
                ' Writes this Object, with its Child elements, as a standalone document rooted at
                ' Object.
                Serializer.Serialize(memoryStream, Me)
                ' Rewinds before reading; otherwise the reader would find nothing after the
                ' written bytes.
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

                streamReader = New System.IO.StreamReader(memoryStream)
                Return streamReader.ReadToEnd()
            Finally

                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If

                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose()
                End If

            End Try

        End Function


        ''' <summary>
        ''' Deserializes workflow markup into an Object object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output Object object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As QuateTor.Actions.Beta.CADFeature.Object, ByRef exception As System.Exception) As Boolean

            exception = Nothing
            obj = Nothing

            Try
                ' The brackets keep [Object] naming this class rather than the Visual Basic
                ' keyword.
                obj = [Object].Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function


        ''' <summary>
        ''' Deserializes workflow markup into an Object object
        ''' </summary>
        ''' <param name="xml">string markup to deserialize</param>
        ''' <param name="obj">Output Object object</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As QuateTor.Actions.Beta.CADFeature.Object) As Boolean
            Dim exception As System.Exception = Nothing
            Return [Object].Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(xml As String) As [Object]

            Dim stringReader As System.IO.StringReader = Nothing

            Try
                stringReader = New System.IO.StringReader(xml)
                ' The cast names the full CADFeature.Object type, so it cannot be confused with
                ' System.Object; the document root must be Object.
                Return CType([Object].Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), QuateTor.Actions.Beta.CADFeature.Object)
            Finally

                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose()
                End If

            End Try

        End Function

        ''' <summary>
        ''' Returns False with the exception instead of throwing when the write fails.
        ''' </summary>
        Public Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing

            Try
                SaveToFile(fileName)
                Return True
            Catch e As System.Exception
                exception = e
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Serializes first and only then creates or overwrites the target file.
        ''' </summary>
        Public Overridable Sub SaveToFile(fileName As String)

            Dim streamWriter As System.IO.StreamWriter = Nothing

            Try
                Dim xmlString As String = Serialize()
                Dim xmlFile As New System.IO.FileInfo(fileName)

                streamWriter = xmlFile.CreateText()
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally

                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If

            End Try

        End Sub

        Public Shared Function LoadFromFile(fileName As String, ByRef obj As QuateTor.Actions.Beta.CADFeature.Object, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                ' Delegates to the throwing overload; any exception from reading or parsing is
                ' caught below.
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function


        Public Shared Function LoadFromFile(fileName As String, ByRef obj As QuateTor.Actions.Beta.CADFeature.Object) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' Reads the whole file as text and hands it to [Object].Deserialize.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String) As [Object]

            Dim fileStream As System.IO.FileStream = Nothing
            Dim streamReader As System.IO.StreamReader = Nothing

            Try
                fileStream = New System.IO.FileStream(fileName,
                  FileMode.Open, FileAccess.Read)

                streamReader = New System.IO.StreamReader(fileStream)

                Dim xmlString As String = streamReader.ReadToEnd()
                streamReader.Close()
                fileStream.Close()

                Return [Object].Deserialize(xmlString)

            Finally

                If (Not (fileStream) Is Nothing) Then
                    fileStream.Dispose()
                End If

                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If

            End Try

        End Function

        ''' <summary>
        ''' Serializer cache for Object, separate from the caches in the other classes.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer


        ''' <summary>
        ''' Created on first use and reused after that for every Serialize and Deserialize of
        ''' Object.
        ''' </summary>
        Private Shared ReadOnly Property Serializer As XmlSerializer

            Get
                If ([Object].sSerializer Is Nothing) Then
                    [Object].sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(QuateTor.Actions.Beta.CADFeature.Object))
                End If
                Return [Object].sSerializer
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Smallest element type: a Child carries only the elid attribute and no nested elements.
    ''' Serialized on its own, it becomes &lt;Child elid="..."/&gt;.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute(“System.Xml”, “4.8.3752.0”),
    System.SerializableAttribute(),
    System.ComponentModel.DesignerCategoryAttribute(“code”),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
    System.Xml.Serialization.XmlRootAttribute(Namespace:="", IsNullable:=False)>
    Public Class Child

        ''' <summary>
        ''' Left Nothing until set. A Nothing elid is omitted, giving an empty &lt;Child /&gt;
        ''' element.
        ''' </summary>
        Private elidField As String

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property elid() As String
            Get
                Return Me.elidField
            End Get
            Set
                Me.elidField = value
            End Set
        End Property

        ''' <summary>
        ''' Serializes current Child object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String

            Dim streamReader As System.IO.StreamReader = Nothing
            Dim memoryStream As System.IO.MemoryStream = Nothing

            Try
                memoryStream = New System.IO.MemoryStream()
                ' Writes a standalone document with Child as its root.
                Serializer.Serialize(memoryStream, Me)
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

                streamReader = New System.IO.StreamReader(memoryStream)
                Return streamReader.ReadToEnd()
            Finally

                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If

                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose()
                End If

            End Try

        End Function


        ''' <summary>
        ''' Deserializes workflow markup into an Child object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output Child object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As QuateTor.Actions.Beta.CADFeature.Child, ByRef exception As System.Exception) As Boolean

            exception = Nothing
            obj = Nothing

            Try
                ' Parse failures, including a root other than Child, come back as False.
                obj = Child.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function


        ''' <summary>
        ''' Deserializes workflow markup into an Child object
        ''' </summary>
        ''' <param name="xml">string markup to deserialize</param>
        ''' <param name="obj">Output Child object</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As QuateTor.Actions.Beta.CADFeature.Child) As Boolean
            Dim exception As System.Exception = Nothing
            Return Child.Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(xml As String) As Child

            Dim stringReader As System.IO.StringReader = Nothing

            Try
                stringReader = New System.IO.StringReader(xml)
                ' Expects Child as the document root; without an elid attribute, the result has
                ' elid Nothing.
                Return CType(Child.Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), QuateTor.Actions.Beta.CADFeature.Child)
            Finally

                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose()
                End If

            End Try

        End Function

        Public Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing

            Try
                SaveToFile(fileName)
                Return True
            Catch e As System.Exception
                exception = e
                Return False
            End Try

        End Function

        Public Overridable Sub SaveToFile(fileName As String)

            Dim streamWriter As System.IO.StreamWriter = Nothing

            Try
                Dim xmlString As String = Serialize()
                Dim xmlFile As New System.IO.FileInfo(fileName)

                ' Creates or overwrites the file at fileName before writing.
                streamWriter = xmlFile.CreateText()
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally

                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If

            End Try

        End Sub

        Public Shared Function LoadFromFile(fileName As String, ByRef obj As QuateTor.Actions.Beta.CADFeature.Child, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function


        Public Shared Function LoadFromFile(fileName As String, ByRef obj As QuateTor.Actions.Beta.CADFeature.Child) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(fileName As String) As Child

            Dim fileStream As System.IO.FileStream = Nothing
            Dim streamReader As System.IO.StreamReader = Nothing

            Try
                fileStream = New System.IO.FileStream(fileName,
              FileMode.Open, FileAccess.Read)

                streamReader = New System.IO.StreamReader(fileStream)

                Dim xmlString As String = streamReader.ReadToEnd()
                streamReader.Close()
                fileStream.Close()

                ' Parses through the string overload, so file loading uses the same root element
                ' rule.
                Return Child.Deserialize(xmlString)

            Finally

                If (Not (fileStream) Is Nothing) Then
                    fileStream.Dispose()
                End If

                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If

            End Try

        End Function

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer


        Private Shared ReadOnly Property Serializer As XmlSerializer

            Get
                If (Child.sSerializer Is Nothing) Then
                    ' Built once on first use and reused for later calls on Child.
                    Child.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(QuateTor.Actions.Beta.CADFeature.Child))
                End If
                Return Child.sSerializer
            End Get
        End Property

    End Class


End Namespace
