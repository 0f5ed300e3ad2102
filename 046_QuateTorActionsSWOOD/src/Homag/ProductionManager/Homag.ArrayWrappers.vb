' Four classes each wrap a single list of repeated XML elements for one data-contract import
' namespace and move that list between objects, strings and files. Each class follows the same
' path. Save turns the instance into a string through Serialize, using a shared XmlSerializer
' built on first use, then writes that string to a file. Load reads a whole file into a string and
' hands it to Deserialize, which builds a new instance. The ByRef overloads wrap the throwing
' versions, clear their outputs first and report any exception as a False result, and every
' overload without an encoding uses UTF-8.
Imports System.IO

Namespace Homag.ProductionManager

    ''' <summary>
    ''' The root element takes the class name, ArrayOforder, in the namespace given here; IsNullable
    ''' on the root means a Nothing instance is written as a nil root element rather than omitted.
    ''' </summary>
    <System.Serializable()>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0")>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/" &
     "2004/07/HomagGroup.ProductionManager.Core.Logic.Import")>
    <System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://schemas.datacontract.org/" &
     "2004/07/HomagGroup.ProductionManager.Core.Logic.Import", IsNullable:=True)>
    Public Class ArrayOforder

        ''' <summary>
        ''' Starts as an empty list so callers can Add at once; the setter can replace it with
        ''' another list or with Nothing, and either serializes to a root with no order children.
        ''' </summary>
        Private orderField As List(Of order)

        ''' <summary>
        ''' One serializer per class, shared by every instance and kept for the life of the process,
        ''' because building an XmlSerializer generates serialization code and is costly to repeat.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Public Sub New()
            Me.orderField = New List(Of order)
        End Sub

        ''' <summary>
        ''' There is no wrapping element: each list item becomes its own order child directly under
        ''' the root, and a Nothing entry is written as an order element marked xsi:nil instead of
        ''' being skipped.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("order", IsNullable:=True)>
        Public Property order As List(Of order)
            Get
                Return Me.orderField
            End Get
            Set(value As List(Of order))
                Me.orderField = value
            End Set
        End Property

        Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
            Get
                ' Created on the first Serialize or Deserialize call; every later call reuses the
                ' cached instance.
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ArrayOforder))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Writes the XML into a memory stream and decodes it back into a string. The encoding sets
        ''' both the bytes the writer produces and the name in the XML declaration, so UTF-8 gives
        ''' encoding="utf-8". Serializer exceptions reach the caller after the Finally block has
        ''' disposed the streams.
        ''' </summary>
        Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
            Dim xmlDoc As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing

            Try

                ms = New MemoryStream
                Dim xs As System.Xml.XmlWriterSettings
                xs = New System.Xml.XmlWriterSettings
                xs.Encoding = encoding
                Dim xw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, xs)

                Serializer.Serialize(xw, Me)
                ' Rewinding is required because the writer leaves the position at the end; without
                ' it ReadToEnd would return an empty string.
                ms.Seek(0, SeekOrigin.Begin)
                ' The reader decodes as UTF-8 unless it finds a byte order mark, which it
                ' consumes, so the preamble written for UTF-8 or UTF-16 does not appear at the
                ' start of the returned string.
                sr = New StreamReader(ms)
                xmlDoc = sr.ReadToEnd

            Finally

                If sr Is Nothing = False Then sr.Dispose()
                If ms Is Nothing = False Then ms.Dispose()
            End Try

            Return xmlDoc

        End Function

        Public Overridable Function Serialize() As String
            Return Me.Serialize(System.Text.Encoding.UTF8)
        End Function


        ''' <summary>
        ''' Non-throwing form. Both outputs are reset before parsing, so on failure obj stays
        ''' Nothing and the exception, including a parse error, is handed back instead of raised.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ArrayOforder, ByRef exception As System.Exception) As Boolean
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


        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ArrayOforder) As Boolean
            ' Passing Nothing as the ByRef exception argument discards the captured error, leaving
            ' the caller only the Boolean.
            Return Deserialize(xml, obj, Nothing)
        End Function


        ''' <summary>
        ''' Parses a complete XML string and casts the result. A document that is not well formed,
        ''' or whose root is not ArrayOforder in this namespace, makes the serializer throw; a
        ''' Nothing string makes the StringReader constructor throw.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ArrayOforder
            Dim sr As StringReader = Nothing

            Try
                sr = New StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ArrayOforder)

            Finally
                If sr Is Nothing = False Then sr.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Runs the throwing Save and turns any failure, whether in serialization or in file
        ''' access, into False plus the exception.
        ''' </summary>
        Public Overridable Function Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Me.Save(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            Return Me.Save(fileName, System.Text.Encoding.UTF8, exception)
        End Function

        Public Overridable Sub Save(ByVal fileName As String)
            Me.Save(fileName, System.Text.Encoding.UTF8)
        End Sub

        ''' <summary>
        ''' Serializes before opening the file, so a serialization error leaves an existing file
        ''' untouched. The same encoding is used for the XML declaration and for the file's bytes,
        ''' which keeps them in agreement.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
            Dim sw As StreamWriter = Nothing
            Try
                Dim xmlDoc As String = Me.Serialize(encoding)
                ' Append is False, so an existing file is truncated; the writer emits the
                ' encoding's preamble first, such as the UTF-8 byte order mark.
                sw = New StreamWriter(fileName, False, encoding)
                ' WriteLine leaves a line break after the root element, and Load accepts it as
                ' trailing whitespace.
                sw.WriteLine(xmlDoc)
                sw.Close()

            Finally
                If sw Is Nothing = False Then sw.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' ByRef form of Load. It clears obj and exception up front, then reports a missing file, a
        ''' read error or a parse error as False plus the exception.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As ArrayOforder, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Load(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Load(ByVal fileName As String, ByRef obj As ArrayOforder, ByRef exception As System.Exception) As Boolean
            Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function


        ''' <summary>
        ''' This overload drops the exception; callers learn only whether loading succeeded.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByRef obj As ArrayOforder) As Boolean
            Return Load(fileName, obj, Nothing)
        End Function

        Public Shared Function Load(ByVal fileName As String) As ArrayOforder
            Return Load(fileName, System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Every other Load overload ends here. FileMode.Open requires the file to exist, and the
        ''' whole file is read into memory before any parsing.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As ArrayOforder
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing

            Try
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                ' The given encoding applies unless the file starts with a byte order mark, which
                ' the reader detects and follows instead.
                sr = New StreamReader(fs, encoding)
                Dim xmlDoc As String = sr.ReadToEnd
                sr.Close()
                fs.Close()
                ' Both streams are already closed at this point, so the file is released before
                ' parsing starts; the Finally disposals matter only when opening or reading fails.
                Return Deserialize(xmlDoc)

            Finally
                If fs Is Nothing = False Then fs.Dispose()
                If sr Is Nothing = False Then sr.Dispose()
            End Try
        End Function

    End Class

    ''' <summary>
    ''' Same pattern as ArrayOforder for param items: the root is named ArrayOfparam in the same
    ''' namespace.
    ''' </summary>
    <System.Serializable()>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0")>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/" &
     "2004/07/HomagGroup.ProductionManager.Core.Logic.Import")>
    <System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://schemas.datacontract.org/" &
     "2004/07/HomagGroup.ProductionManager.Core.Logic.Import", IsNullable:=True)>
    Public Class ArrayOfparam

        ''' <summary>
        ''' Holds the param children in document order; it is empty after construction and may be
        ''' replaced through the setter.
        ''' </summary>
        Private paramField As List(Of param)

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Public Sub New()
            Me.paramField = New List(Of param)
        End Sub

        ''' <summary>
        ''' Each param item is written as a sibling element under the root, and a Nothing item is
        ''' written as a nil param element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("param", IsNullable:=True)>
        Public Property param As List(Of param)
            Get
                Return Me.paramField
            End Get
            Set(value As List(Of param))
                Me.paramField = value
            End Set
        End Property

        Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
            Get
                ' Lazily created once for ArrayOfparam and shared by all its instances.
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ArrayOfparam))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Builds the string through an XmlWriter over a memory stream; the chosen encoding appears
        ''' in the XML declaration, and any serializer exception passes through to the caller.
        ''' </summary>
        Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
            Dim xmlDoc As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing

            Try

                ms = New MemoryStream
                Dim xs As System.Xml.XmlWriterSettings
                xs = New System.Xml.XmlWriterSettings
                xs.Encoding = encoding
                Dim xw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, xs)

                Serializer.Serialize(xw, Me)
                ' The stream must be back at position zero before it is decoded, or the result
                ' would be empty.
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms)
                xmlDoc = sr.ReadToEnd

            Finally

                If sr Is Nothing = False Then sr.Dispose()
                If ms Is Nothing = False Then ms.Dispose()
            End Try

            Return xmlDoc

        End Function

        Public Overridable Function Serialize() As String
            Return Me.Serialize(System.Text.Encoding.UTF8)
        End Function


        ''' <summary>
        ''' Both ByRef outputs are cleared first, so a failed parse leaves obj as Nothing and puts
        ''' the error in exception.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ArrayOfparam, ByRef exception As System.Exception) As Boolean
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


        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ArrayOfparam) As Boolean
            Return Deserialize(xml, obj, Nothing)
        End Function


        ''' <summary>
        ''' Throws when the text is not well-formed XML or its root does not match ArrayOfparam in
        ''' this namespace.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ArrayOfparam
            Dim sr As StringReader = Nothing

            Try
                sr = New StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ArrayOfparam)

            Finally
                If sr Is Nothing = False Then sr.Dispose()
            End Try

        End Function

        Public Overridable Function Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Me.Save(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            Return Me.Save(fileName, System.Text.Encoding.UTF8, exception)
        End Function

        Public Overridable Sub Save(ByVal fileName As String)
            Me.Save(fileName, System.Text.Encoding.UTF8)
        End Sub

        ''' <summary>
        ''' Produces the XML before creating the file, then overwrites any existing file using the
        ''' same encoding as the declaration, followed by one trailing line break.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
            Dim sw As StreamWriter = Nothing
            Try
                Dim xmlDoc As String = Me.Serialize(encoding)
                sw = New StreamWriter(fileName, False, encoding)
                sw.WriteLine(xmlDoc)
                sw.Close()

            Finally
                If sw Is Nothing = False Then sw.Dispose()
            End Try
        End Sub

        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As ArrayOfparam, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Load(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Load(ByVal fileName As String, ByRef obj As ArrayOfparam, ByRef exception As System.Exception) As Boolean
            Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function


        Public Shared Function Load(ByVal fileName As String, ByRef obj As ArrayOfparam) As Boolean
            Return Load(fileName, obj, Nothing)
        End Function

        Public Shared Function Load(ByVal fileName As String) As ArrayOfparam
            Return Load(fileName, System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Opens an existing file read-only, decodes it with the given encoding unless a byte order
        ''' mark overrides it, and parses the full text through Deserialize.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As ArrayOfparam
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing

            Try
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs, encoding)
                Dim xmlDoc As String = sr.ReadToEnd
                sr.Close()
                fs.Close()
                Return Deserialize(xmlDoc)

            Finally
                If fs Is Nothing = False Then fs.Dispose()
                If sr Is Nothing = False Then sr.Dispose()
            End Try
        End Function

    End Class

    ''' <summary>
    ''' TypeName and the root element name are both set to ArrayOfentity, so the XML never carries
    ''' the class name's trailing 1; documents with an ArrayOfentity root in this namespace map to
    ''' this class.
    ''' </summary>
    <Global.System.Serializable(),
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),
     Global.System.ComponentModel.DesignerCategoryAttribute("code"),
     Global.System.Xml.Serialization.XmlTypeAttribute(TypeName:="ArrayOfentity", [Namespace]:="http://schemas.datacontract.org/2004/07/HomagGroup.ProductionMana" &
                                                                                     "ger.Core.Logic.Import"),
     Global.System.Xml.Serialization.XmlRootAttribute("ArrayOfentity", [Namespace]:="http://schemas.datacontract.org/2004/07/HomagGroup.ProductionManager.Cor" &
                                                                                    "e.Logic.Import", IsNullable:=true)>
    Public Class ArrayOfentity1

        ''' <summary>
        ''' Backing list for the entity children; empty after construction, so an unfilled instance
        ''' serializes to an empty ArrayOfentity root.
        ''' </summary>
        Private entityField As List(Of entity)

        Private Shared sSerializer As Global.System.Xml.Serialization.XmlSerializer

        Public Sub New()
            Me.entityField = New List(Of entity)
        End Sub

        ''' <summary>
        ''' Each entity item becomes a separate child element directly under the root, and a Nothing
        ''' item is kept as a nil entity element.
        ''' </summary>
        <Global.System.Xml.Serialization.XmlElementAttribute("entity", IsNullable:=true)>
        Public Property entity As List(Of entity)
            Get
                Return Me.entityField
            End Get
            Set(value As List(Of entity))
                Me.entityField = value
            End Set
        End Property

        Private Shared ReadOnly Property Serializer As Global.System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    ' Built from ArrayOfentity1, so it reads the renamed root from the attributes
                    ' above; it is created once and then shared.
                    sSerializer = New Global.System.Xml.Serialization.XmlSerializer(GetType(ArrayOfentity1))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Follows the same memory-stream round trip as the other wrappers: serialize with the
        ''' requested encoding, rewind, and decode back to text with the byte order mark removed.
        ''' </summary>
        Public Overridable Function Serialize(ByVal encoding As Global.System.Text.Encoding) As String
            Dim xmlDoc As String
            Dim sr As Global.System.IO.StreamReader = Nothing
            Dim ms As Global.System.IO.MemoryStream = Nothing

                Try
                    
                    ms = New Global.System.IO.MemoryStream
                    Dim xs As Global.System.Xml.XmlWriterSettings
                    xs = New Global.System.Xml.XmlWriterSettings
                    xs.Encoding = encoding
                    Dim xw As Global.System.Xml.XmlWriter = Global.System.Xml.XmlWriter.Create(ms, xs)
            
                    Serializer.Serialize(xw, Me)
                    ms.Seek(0, Global.System.IO.SeekOrigin.Begin)
                    sr = New Global.System.IO.StreamReader(ms)
                    xmlDoc = sr.ReadToEnd
                    
                Finally
                    
                    If sr Is Nothing = False Then sr.Dispose()
                    If ms Is Nothing = False Then ms.Dispose()
                End Try
            
            Return xmlDoc
            
        End Function

        Public Overridable Function Serialize() As String
            Return Me.Serialize(Global.System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' A failed parse returns False with obj left as Nothing and the exception filled in;
        ''' nothing is thrown to the caller.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ArrayOfentity1, ByRef exception As Global.System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return true
            Catch ex As Exception
                exception = ex
                Return false
            End Try
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ArrayOfentity1) As Boolean
            Return Deserialize(xml, obj, Nothing)
        End Function

        ''' <summary>
        ''' The root must be ArrayOfentity, not ArrayOfentity1, or the serializer throws.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ArrayOfentity1
            Dim sr As Global.System.IO.StringReader = Nothing

                Try
                    sr = New Global.System.IO.StringReader(xml)
                    Return CType(Serializer.Deserialize(Global.System.Xml.XmlReader.Create(sr)), ArrayOfentity1)
                    
                Finally
                    
                    If sr Is Nothing = False Then sr.Dispose()
                End Try
            
        End Function

        Public Overridable Function Save(ByVal fileName As String, ByVal encoding As Global.System.Text.Encoding, ByRef exception As Global.System.Exception) As Boolean
            exception = Nothing
            Try
                Me.Save(fileName, encoding)
                Return true
            Catch ex As Exception
                exception = ex
                Return false
            End Try
        End Function

        Public Overridable Function Save(ByVal fileName As String, ByRef exception As Global.System.Exception) As Boolean
            Return Me.Save(fileName, Global.System.Text.Encoding.UTF8, exception)
        End Function

        Public Overridable Sub Save(ByVal fileName As String)
            Me.Save(fileName, Global.System.Text.Encoding.UTF8)
        End Sub

        ''' <summary>
        ''' Overwrites the target file only after serialization succeeds; the file bytes and the XML
        ''' declaration share the one encoding passed in.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As Global.System.Text.Encoding)
            Dim sw As Global.System.IO.StreamWriter = Nothing
                Try
                    Dim xmlDoc As String = Me.Serialize(encoding)
                    sw = New Global.System.IO.StreamWriter(fileName, false, encoding)
                    sw.WriteLine(xmlDoc)
                    sw.Close()
                    
                Finally
                    
                    If sw Is Nothing = False Then sw.Dispose()
                    
                End Try
            
        End Sub

        Public Shared Function Load(ByVal fileName As String, ByVal encoding As Global.System.Text.Encoding, ByRef obj As ArrayOfentity1, ByRef exception As Global.System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Load(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return false
            End Try
        End Function

        Public Shared Function Load(ByVal fileName As String, ByRef obj As ArrayOfentity1, ByRef exception As Global.System.Exception) As Boolean
            Return Load(fileName, Global.System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Shared Function Load(ByVal fileName As String, ByRef obj As ArrayOfentity1) As Boolean
            Return Load(fileName, obj, Nothing)
        End Function

        Public Shared Function Load(ByVal fileName As String) As ArrayOfentity1
            Return Load(fileName, Global.System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Needs an existing file. It reads all of the file with the given encoding, or the one
        ''' named by a byte order mark, then parses the text as ArrayOfentity.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As Global.System.Text.Encoding) As ArrayOfentity1
            Dim fs As Global.System.IO.FileStream = Nothing
            Dim sr As Global.System.IO.StreamReader = Nothing

                Try
                    fs = New Global.System.IO.FileStream(fileName, Global.System.IO.FileMode.Open, Global.System.IO.FileAccess.Read)
                    sr = New Global.System.IO.StreamReader(fs, encoding)
                    Dim xmlDoc As String = sr.ReadToEnd
                    sr.Close()
                    fs.Close()
                    Return Deserialize(xmlDoc)
                    
                Finally
                    
                    If fs Is Nothing = False Then fs.Dispose()
                    If sr Is Nothing = False Then sr.Dispose()
                End Try
            
        End Function

    End Class

    ''' <summary>
    ''' The root element is ArrayOfimage in the same namespace, and its children are repeated image
    ''' elements.
    ''' </summary>
    <System.Serializable()>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0")>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/" &
     "2004/07/HomagGroup.ProductionManager.Core.Logic.Import")>
    <System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://schemas.datacontract.org/" &
     "2004/07/HomagGroup.ProductionManager.Core.Logic.Import", IsNullable:=True)>
    Public Class ArrayOfimage

        ''' <summary>
        ''' List of image children in document order; never Nothing after construction unless a
        ''' caller sets it so.
        ''' </summary>
        Private imageField As List(Of image)

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Public Sub New()
            Me.imageField = New List(Of image)
        End Sub

        ''' <summary>
        ''' Items are written as sibling image elements with no wrapper, and a Nothing item is
        ''' written as a nil image element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("image", IsNullable:=True)>
        Public Property image As List(Of image)
            Get
                Return Me.imageField
            End Get
            Set(value As List(Of image))
                Me.imageField = value
            End Set
        End Property

        Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    ' Lazily built on first use for ArrayOfimage and shared across all its
                    ' instances.
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ArrayOfimage))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' The returned string starts with an XML declaration naming the given encoding, and any
        ''' serializer exception reaches the caller.
        ''' </summary>
        Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
            Dim xmlDoc As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing

            Try

                ms = New MemoryStream
                Dim xs As System.Xml.XmlWriterSettings
                xs = New System.Xml.XmlWriterSettings
                xs.Encoding = encoding
                Dim xw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, xs)

                Serializer.Serialize(xw, Me)
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms)
                xmlDoc = sr.ReadToEnd

            Finally

                If sr Is Nothing = False Then sr.Dispose()
                If ms Is Nothing = False Then ms.Dispose()
            End Try

            Return xmlDoc

        End Function

        Public Overridable Function Serialize() As String
            Return Me.Serialize(System.Text.Encoding.UTF8)
        End Function


        ''' <summary>
        ''' Any exception is caught and returned through exception; obj is Nothing whenever the
        ''' result is False.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ArrayOfimage, ByRef exception As System.Exception) As Boolean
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


        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ArrayOfimage) As Boolean
            Return Deserialize(xml, obj, Nothing)
        End Function


        ''' <summary>
        ''' Expects a complete document with an ArrayOfimage root in this namespace; anything else
        ''' makes the serializer throw.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ArrayOfimage
            Dim sr As StringReader = Nothing

            Try
                sr = New StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ArrayOfimage)

            Finally
                If sr Is Nothing = False Then sr.Dispose()
            End Try

        End Function

        Public Overridable Function Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Me.Save(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            Return Me.Save(fileName, System.Text.Encoding.UTF8, exception)
        End Function

        Public Overridable Sub Save(ByVal fileName As String)
            Me.Save(fileName, System.Text.Encoding.UTF8)
        End Sub

        ''' <summary>
        ''' Serialization runs first, so an existing file is replaced only once the XML has been
        ''' produced; append False truncates it before writing.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
            Dim sw As StreamWriter = Nothing
            Try
                Dim xmlDoc As String = Me.Serialize(encoding)
                sw = New StreamWriter(fileName, False, encoding)
                sw.WriteLine(xmlDoc)
                sw.Close()

            Finally
                If sw Is Nothing = False Then sw.Dispose()
            End Try
        End Sub

        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As ArrayOfimage, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Load(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Load(ByVal fileName As String, ByRef obj As ArrayOfimage, ByRef exception As System.Exception) As Boolean
            Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function


        Public Shared Function Load(ByVal fileName As String, ByRef obj As ArrayOfimage) As Boolean
            Return Load(fileName, obj, Nothing)
        End Function

        Public Shared Function Load(ByVal fileName As String) As ArrayOfimage
            Return Load(fileName, System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Requires the file to exist and reads it entirely before parsing; a byte order mark in
        ''' the file takes precedence over the encoding argument.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As ArrayOfimage
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing

            Try
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs, encoding)
                Dim xmlDoc As String = sr.ReadToEnd
                sr.Close()
                fs.Close()
                Return Deserialize(xmlDoc)

            Finally
                If fs Is Nothing = False Then fs.Dispose()
                If sr Is Nothing = False Then sr.Dispose()
            End Try
        End Function

    End Class

End Namespace
