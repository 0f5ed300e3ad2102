' Maps an XML transaction file onto a tree of classes that XmlSerializer reads and writes. xmlType
' is the <xml> root and holds one transactionsType, which holds one transactionType. Its document
' list holds documentType items, each owning a configurationType that lists attribute entries and
' further referenced documentType items, so documents can nest to any depth. Every class has the
' same member set: a lazily built shared serializer, Serialize to a string, Deserialize from a
' string, Save to a file and Load from a file, plus Boolean overloads that catch exceptions and
' return them through a ByRef parameter. Save builds on Serialize and Load builds on Deserialize,
' so file and string forms of a class always match.
#Region "Using Directives"
Imports System.IO
Imports System.Xml.Serialization

#End Region

Namespace AMS.PDM


    ''' <summary>
    ''' Root of the tree. XmlRoot renames the element to &lt;xml&gt; with no namespace, so only
    ''' input whose outermost element is &lt;xml&gt; deserializes into this type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0")>
    <System.SerializableAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlRootAttribute("xml", [Namespace]:="", IsNullable:=False)>
    Public Class xmlType

        ''' <summary>
        ''' Single child, written as a &lt;transactions&gt; element because no attribute renames the
        ''' property.
        ''' </summary>
        Private transactionsField As transactionsType

        ''' <summary>
        ''' Shared by all xmlType instances and filled on first use by Serializer, so the costly
        ''' XmlSerializer construction happens once rather than on every call.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Public Sub New()
            MyBase.New
            ' Created up front so a new xmlType already serializes a <transactions> child and
            ' callers can reach transactions.transaction without null checks; when reading, a file
            ' without that element keeps this default.
            Me.transactionsField = New transactionsType()
        End Sub

        Public Property transactions() As transactionsType
            Get
                Return Me.transactionsField
            End Get
            Set(value As transactionsType)
                Me.transactionsField = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the serializer only while sSerializer is still Nothing and returns the cached one
        ''' afterwards; every Serialize and Deserialize call in this class goes through it.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(xmlType))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Writes the tree into an in-memory stream as bytes in the given encoding, then reads
        ''' those bytes back into a string. The returned string keeps the XML declaration naming
        ''' that encoding, even though the string itself is UTF-16 in memory.
        ''' </summary>
        Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
            Dim serialized = String.Empty
            Dim reader As System.IO.StreamReader = Nothing
            Dim stream As System.IO.MemoryStream = Nothing
            Try
                Dim namespaces As System.Xml.Serialization.XmlSerializerNamespaces = New System.Xml.Serialization.XmlSerializerNamespaces
                ' Mapping the empty prefix to the empty namespace stops the serializer from adding
                ' xmlns:xsi and xmlns:xsd declarations to the <xml> root; the other classes skip
                ' this step and keep them.
                namespaces.Add("", "")
                stream = New System.IO.MemoryStream()
                ' Tab-indented output with one element per line and the <?xml ...?> declaration
                ' kept; the other classes use default settings and write everything on one line.
                Dim writersettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings With {
            .Indent = True,
            .IndentChars = vbTab,
            .OmitXmlDeclaration = False
                }
                ' Sets both the bytes produced and the encoding named in the declaration, e.g.
                ' Encoding.UTF8 gives encoding="utf-8" and also a byte order mark at the start of
                ' the stream.
                writersettings.Encoding = encoding
                Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stream, writersettings)
                Serializer.Serialize(writer, Me, namespaces)
                ' The writer leaves the position at the end of the data, so the stream is rewound
                ' first; without this ReadToEnd would return an empty string.
                stream.Seek(0, System.IO.SeekOrigin.Begin)
                ' With default settings StreamReader decodes as UTF-8 unless a byte order mark
                ' names another Unicode encoding, so UTF-8 and UTF-16 output read back correctly;
                ' the mark itself does not end up in the string.
                reader = New System.IO.StreamReader(stream)
                serialized = reader.ReadToEnd
            Finally
                ' Disposing the reader also closes the stream it wraps; the second check still
                ' disposes the stream when an exception hit before the reader existed.
                If (reader IsNot Nothing) Then
                    reader.Dispose
                End If
                If (stream IsNot Nothing) Then
                    stream.Dispose
                End If
            End Try
            Return serialized
        End Function

        ''' <summary>
        ''' UTF-8 overload. Every Save and Load overload without an encoding parameter uses the same
        ''' default.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Return Serialize(System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Try-style wrapper: returns True with obj set, or False with obj Nothing and exception
        ''' holding whatever Deserialize threw, so the exception never propagates to the caller.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As xmlType, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            ' Cleared before the attempt so a failed parse never leaves the caller's earlier value
            ' in obj.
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
        ''' Same as the three-argument form, but the exception is dropped, so a False result carries
        ''' no reason.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As xmlType) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Throwing form that the other overloads build on. A Nothing argument throws from the
        ''' StringReader constructor, leaving reader Nothing for the Finally. Malformed XML or a
        ''' root other than &lt;xml&gt; surfaces from XmlSerializer as an InvalidOperationException.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As xmlType
            Dim reader As System.IO.StringReader = Nothing
            Try
                reader = New System.IO.StringReader(xml)
                ' The cast succeeds whenever Deserialize returns, because this serializer was
                ' built for xmlType.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)), xmlType)
            Finally
                If (reader IsNot Nothing) Then
                    reader.Dispose
                End If
            End Try
        End Function

        ''' <summary>
        ''' Boolean form of Save: any exception from serializing or writing is caught and handed
        ''' back through exception.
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

        ''' <summary>
        ''' Fixes the encoding to UTF-8 and keeps the catch-and-return behaviour of the
        ''' three-argument overload.
        ''' </summary>
        Public Overridable Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            Return Save(fileName, System.Text.Encoding.UTF8, exception)
        End Function

        ''' <summary>
        ''' Throwing form with UTF-8; file errors such as a missing directory or denied access reach
        ''' the caller.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String)
            Save(fileName, System.Text.Encoding.UTF8)
        End Sub

        ''' <summary>
        ''' Core writer that every other Save overload of this class ends in.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
            Dim writer As System.IO.StreamWriter = Nothing
            Try
                ' Serialized before the file is opened, so a serialization failure leaves any
                ' existing file untouched rather than truncated.
                Dim xmlString As String = Serialize(encoding)
                ' Passing False replaces an existing file instead of appending to it.
                writer = New System.IO.StreamWriter(fileName, False, encoding)
                ' WriteLine adds a line break after the closing tag; XML allows trailing
                ' whitespace after the root, so Load still reads the file back.
                writer.WriteLine(xmlString)
                ' Close flushes the buffered text to disk; the Finally disposal covers the paths
                ' where an exception skips this line.
                writer.Close
            Finally
                If (writer IsNot Nothing) Then
                    writer.Dispose
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Try-style Load: obj is Nothing and exception is set when the file cannot be opened or
        ''' its content fails to parse.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As xmlType, ByRef exception As System.Exception) As Boolean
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

        Public Shared Function Load(ByVal fileName As String, ByRef obj As xmlType, ByRef exception As System.Exception) As Boolean
            Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        ''' <summary>
        ''' Drops the exception, so a False result cannot tell a missing file from bad XML.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByRef obj As xmlType) As Boolean
            Dim exception As System.Exception = Nothing
            Return Load(fileName, obj, exception)
        End Function

        Public Shared Function Load(ByVal fileName As String) As xmlType
            Return Load(fileName, System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Reads the whole file into one string and passes it to Deserialize, so parsing rules and
        ''' failures match those for in-memory XML.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As xmlType
            Dim file As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                ' FileMode.Open requires the file to exist and throws FileNotFoundException
                ' otherwise; FileAccess.Read leaves the file unchanged.
                file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                ' The given encoding is only the fallback: a byte order mark at the start of the
                ' file overrides it.
                sr = New System.IO.StreamReader(file, encoding)
                Dim xmlString As String = sr.ReadToEnd
                ' Closing both before parsing means the file is not held open while the XML is
                ' deserialized.
                sr.Close
                file.Close
                Return Deserialize(xmlString)
            Finally
                ' On the normal path Close already released both objects; these disposals matter
                ' when opening or reading throws, and disposing a closed stream does nothing
                ' further.
                If (file IsNot Nothing) Then
                    file.Dispose
                End If
                If (sr IsNot Nothing) Then
                    sr.Dispose
                End If
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Wraps the single transaction. Nested in xmlType its element is &lt;transactions&gt;, but
    ''' standalone Serialize and Deserialize here use the class name &lt;transactionsType&gt; as the
    ''' root, so a fragment saved from this class does not match the nested shape.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0")>
    <System.SerializableAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=True)>
    Public Class transactionsType

        ''' <summary>
        ''' Written as a &lt;transaction&gt; child element, named after the property.
        ''' </summary>
        Private transactionField As transactionType

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Public Sub New()
            MyBase.New
            ' Pre-filled like xmlType's child, so constructing an xmlType builds the chain down to
            ' an empty transactionType.
            Me.transactionField = New transactionType()
        End Sub

        Public Property transaction() As transactionType
            Get
                Return Me.transactionField
            End Get
            Set(value As transactionType)
                Me.transactionField = value
            End Set
        End Property

        ''' <summary>
        ''' Kept apart from xmlType's cache because each XmlSerializer is tied to the root type it
        ''' was built for.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(transactionsType))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Unlike xmlType.Serialize, no namespace list or indentation is set, so the output is one
        ''' line and the root carries xmlns:xsi and xmlns:xsd declarations.
        ''' </summary>
        Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
            Dim serialized = String.Empty
            Dim reader As System.IO.StreamReader = Nothing
            Dim stream As System.IO.MemoryStream = Nothing
            Try
                stream = New System.IO.MemoryStream()
                Dim writersettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
                writersettings.Encoding = encoding
                Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stream, writersettings)
                Serializer.Serialize(writer, Me)
                stream.Seek(0, System.IO.SeekOrigin.Begin)
                reader = New System.IO.StreamReader(stream)
                serialized = reader.ReadToEnd
            Finally
                If (reader IsNot Nothing) Then
                    reader.Dispose
                End If
                If (stream IsNot Nothing) Then
                    stream.Dispose
                End If
            End Try
            Return serialized
        End Function

        Public Overridable Function Serialize() As String
            Return Serialize(System.Text.Encoding.UTF8)
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As transactionsType, ByRef exception As System.Exception) As Boolean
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

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As transactionsType) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Expects &lt;transactionsType&gt; as the root element; an &lt;xml&gt; file is rejected
        ''' here and must go through xmlType.Deserialize.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As transactionsType
            Dim reader As System.IO.StringReader = Nothing
            Try
                reader = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)), transactionsType)
            Finally
                If (reader IsNot Nothing) Then
                    reader.Dispose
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
        ''' Serializes first and only then overwrites the file, so the file stays as it was if
        ''' serialization throws.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
            Dim writer As System.IO.StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize(encoding)
                writer = New System.IO.StreamWriter(fileName, False, encoding)
                writer.WriteLine(xmlString)
                writer.Close
            Finally
                If (writer IsNot Nothing) Then
                    writer.Dispose
                End If
            End Try
        End Sub

        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As transactionsType, ByRef exception As System.Exception) As Boolean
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

        Public Shared Function Load(ByVal fileName As String, ByRef obj As transactionsType, ByRef exception As System.Exception) As Boolean
            Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Shared Function Load(ByVal fileName As String, ByRef obj As transactionsType) As Boolean
            Dim exception As System.Exception = Nothing
            Return Load(fileName, obj, exception)
        End Function

        Public Shared Function Load(ByVal fileName As String) As transactionsType
            Return Load(fileName, System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' The file must hold a &lt;transactionsType&gt; root, since its text goes straight to this
        ''' class's Deserialize.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As transactionsType
            Dim file As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New System.IO.StreamReader(file, encoding)
                Dim xmlString As String = sr.ReadToEnd
                sr.Close
                file.Close
                Return Deserialize(xmlString)
            Finally
                If (file IsNot Nothing) Then
                    file.Dispose
                End If
                If (sr IsNot Nothing) Then
                    sr.Dispose
                End If
            End Try
        End Function
    End Class

    ''' <summary>
    ''' One transaction: three string attributes plus the documents it covers. Standalone its root
    ''' element is &lt;transactionType&gt;; nested it appears as &lt;transaction&gt;.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0")>
    <System.SerializableAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=True)>
    Public Class transactionType

        Private documentField As System.Collections.Generic.List(Of documentType)

        ''' <summary>
        ''' Holds the raw attribute text; no date parsing or format check happens, so any string
        ''' round-trips unchanged.
        ''' </summary>
        Private dateField As String

        Private typeField As String

        Private vaultnameField As String

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Public Sub New()
            MyBase.New
            ' The list exists from construction, so documents can be added at once, and when
            ' reading the serializer appends parsed documents to it.
            Me.documentField = New System.Collections.Generic.List(Of documentType)()
        End Sub

        <System.Xml.Serialization.XmlElementAttribute("document")>
        Public Property document() As System.Collections.Generic.List(Of documentType)
            Get
                Return Me.documentField
            End Get
            Set(value As System.Collections.Generic.List(Of documentType))
                Me.documentField = value
            End Set
        End Property

        ''' <summary>
        ''' Brackets only escape the VB keyword; the XML attribute is still named date, and a
        ''' Nothing value leaves it out.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property [date]() As String
            Get
                Return Me.dateField
            End Get
            Set(value As String)
                Me.dateField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as type="..."; reading a file without this attribute leaves the property
        ''' Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property [type]() As String
            Get
                Return Me.typeField
            End Get
            Set(value As String)
                Me.typeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property vaultname() As String
            Get
                Return Me.vaultnameField
            End Get
            Set(value As String)
                Me.vaultnameField = value
            End Set
        End Property

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(transactionType))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Same single-line, namespace-declaring output as transactionsType.Serialize, rooted at
        ''' &lt;transactionType&gt;.
        ''' </summary>
        Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
            Dim serialized = String.Empty
            Dim reader As System.IO.StreamReader = Nothing
            Dim stream As System.IO.MemoryStream = Nothing
            Try
                stream = New System.IO.MemoryStream()
                Dim writersettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
                writersettings.Encoding = encoding
                Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stream, writersettings)
                Serializer.Serialize(writer, Me)
                stream.Seek(0, System.IO.SeekOrigin.Begin)
                reader = New System.IO.StreamReader(stream)
                serialized = reader.ReadToEnd
            Finally
                If (reader IsNot Nothing) Then
                    reader.Dispose
                End If
                If (stream IsNot Nothing) Then
                    stream.Dispose
                End If
            End Try
            Return serialized
        End Function

        Public Overridable Function Serialize() As String
            Return Serialize(System.Text.Encoding.UTF8)
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As transactionType, ByRef exception As System.Exception) As Boolean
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

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As transactionType) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Root element must be &lt;transactionType&gt;; a &lt;transaction&gt; element cut from a
        ''' larger file is rejected.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As transactionType
            Dim reader As System.IO.StringReader = Nothing
            Try
                reader = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)), transactionType)
            Finally
                If (reader IsNot Nothing) Then
                    reader.Dispose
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
        ''' Writes only this transaction, so the file holds a &lt;transactionType&gt; root that
        ''' xmlType.Load cannot read.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
            Dim writer As System.IO.StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize(encoding)
                writer = New System.IO.StreamWriter(fileName, False, encoding)
                writer.WriteLine(xmlString)
                writer.Close
            Finally
                If (writer IsNot Nothing) Then
                    writer.Dispose
                End If
            End Try
        End Sub

        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As transactionType, ByRef exception As System.Exception) As Boolean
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

        Public Shared Function Load(ByVal fileName As String, ByRef obj As transactionType, ByRef exception As System.Exception) As Boolean
            Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Shared Function Load(ByVal fileName As String, ByRef obj As transactionType) As Boolean
            Dim exception As System.Exception = Nothing
            Return Load(fileName, obj, exception)
        End Function

        Public Shared Function Load(ByVal fileName As String) As transactionType
            Return Load(fileName, System.Text.Encoding.UTF8)
        End Function

        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As transactionType
            Dim file As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New System.IO.StreamReader(file, encoding)
                Dim xmlString As String = sr.ReadToEnd
                sr.Close
                file.Close
                Return Deserialize(xmlString)
            Finally
                If (file IsNot Nothing) Then
                    file.Dispose
                End If
                If (sr IsNot Nothing) Then
                    sr.Dispose
                End If
            End Try
        End Function
    End Class

    ''' <summary>
    ''' One document entry, identified by aliasset and pdmweid attributes and carrying one
    ''' configuration. It is also the item type of configurationType.references, which makes the
    ''' tree recursive.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0")>
    <System.SerializableAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=True)>
    Public Class documentType

        ''' <summary>
        ''' Single child, written as &lt;configuration&gt;.
        ''' </summary>
        Private configurationField As configurationType

        Private aliassetField As String

        Private pdmweidField As String

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Public Sub New()
            MyBase.New
            ' The new configuration creates only empty lists and no further documents, so
            ' constructing a document does not recurse.
            Me.configurationField = New configurationType()
        End Sub

        Public Property configuration() As configurationType
            Get
                Return Me.configurationField
            End Get
            Set(value As configurationType)
                Me.configurationField = value
            End Set
        End Property

        ''' <summary>
        ''' Attribute whose XML name matches the property name as written.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property aliasset() As String
            Get
                Return Me.aliassetField
            End Get
            Set(value As String)
                Me.aliassetField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property pdmweid() As String
            Get
                Return Me.pdmweidField
            End Get
            Set(value As String)
                Me.pdmweidField = value
            End Set
        End Property

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(documentType))
                End If
                Return sSerializer
            End Get
        End Property

        Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
            Dim serialized = String.Empty
            Dim reader As System.IO.StreamReader = Nothing
            Dim stream As System.IO.MemoryStream = Nothing
            Try
                stream = New System.IO.MemoryStream()
                Dim writersettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
                writersettings.Encoding = encoding
                Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stream, writersettings)
                Serializer.Serialize(writer, Me)
                stream.Seek(0, System.IO.SeekOrigin.Begin)
                reader = New System.IO.StreamReader(stream)
                serialized = reader.ReadToEnd
            Finally
                If (reader IsNot Nothing) Then
                    reader.Dispose
                End If
                If (stream IsNot Nothing) Then
                    stream.Dispose
                End If
            End Try
            Return serialized
        End Function

        Public Overridable Function Serialize() As String
            Return Serialize(System.Text.Encoding.UTF8)
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As documentType, ByRef exception As System.Exception) As Boolean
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

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As documentType) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As documentType
            Dim reader As System.IO.StringReader = Nothing
            Try
                reader = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)), documentType)
            Finally
                If (reader IsNot Nothing) Then
                    reader.Dispose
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
        ''' Serializes this document and everything nested under its configuration, including all
        ''' referenced documents, before touching the file.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
            Dim writer As System.IO.StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize(encoding)
                writer = New System.IO.StreamWriter(fileName, False, encoding)
                writer.WriteLine(xmlString)
                writer.Close
            Finally
                If (writer IsNot Nothing) Then
                    writer.Dispose
                End If
            End Try
        End Sub

        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As documentType, ByRef exception As System.Exception) As Boolean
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

        Public Shared Function Load(ByVal fileName As String, ByRef obj As documentType, ByRef exception As System.Exception) As Boolean
            Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Shared Function Load(ByVal fileName As String, ByRef obj As documentType) As Boolean
            Dim exception As System.Exception = Nothing
            Return Load(fileName, obj, exception)
        End Function

        Public Shared Function Load(ByVal fileName As String) As documentType
            Return Load(fileName, System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' The file must hold a standalone &lt;documentType&gt; root.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As documentType
            Dim file As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New System.IO.StreamReader(file, encoding)
                Dim xmlString As String = sr.ReadToEnd
                sr.Close
                file.Close
                Return Deserialize(xmlString)
            Finally
                If (file IsNot Nothing) Then
                    file.Dispose
                End If
                If (sr IsNot Nothing) Then
                    sr.Dispose
                End If
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Named configuration of a document, holding flat attribute entries and a wrapped list of
    ''' referenced documents.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0")>
    <System.SerializableAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=True)>
    Public Class configurationType

        ''' <summary>
        ''' Items are attributeType, serialized as repeated &lt;attribute&gt; elements.
        ''' </summary>
        Private attributeField As System.Collections.Generic.List(Of attributeType)

        ''' <summary>
        ''' Each reference is a full documentType with its own configuration, so references can nest
        ''' to any depth and serialization follows all of them.
        ''' </summary>
        Private referencesField As System.Collections.Generic.List(Of documentType)

        Private nameField As String

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Public Sub New()
            MyBase.New
            ' Both lists start empty so deserialization appends into them and callers can Add
            ' without checks; an empty references list is still written as an empty <references />
            ' element.
            Me.referencesField = New System.Collections.Generic.List(Of documentType)()
            Me.attributeField = New System.Collections.Generic.List(Of attributeType)()
        End Sub

        ''' <summary>
        ''' Each attribute is a direct &lt;attribute&gt; child of &lt;configuration&gt;, with no
        ''' wrapper element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("attribute")>
        Public Property attribute() As System.Collections.Generic.List(Of attributeType)
            Get
                Return Me.attributeField
            End Get
            Set(value As System.Collections.Generic.List(Of attributeType))
                Me.attributeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlArrayItemAttribute("document", IsNullable:=False)>
        Public Property references() As System.Collections.Generic.List(Of documentType)
            Get
                Return Me.referencesField
            End Get
            Set(value As System.Collections.Generic.List(Of documentType))
                Me.referencesField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as name="..." on &lt;configuration&gt;; Nothing leaves it out.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(value As String)
                Me.nameField = value
            End Set
        End Property

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(configurationType))
                End If
                Return sSerializer
            End Get
        End Property

        Public Overridable Function Serialize(ByVal encoding As System.Text.Encoding) As String
            Dim serialized = String.Empty
            Dim reader As System.IO.StreamReader = Nothing
            Dim stream As System.IO.MemoryStream = Nothing
            Try
                stream = New System.IO.MemoryStream()
                Dim writersettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
                writersettings.Encoding = encoding
                Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stream, writersettings)
                Serializer.Serialize(writer, Me)
                stream.Seek(0, System.IO.SeekOrigin.Begin)
                reader = New System.IO.StreamReader(stream)
                serialized = reader.ReadToEnd
            Finally
                If (reader IsNot Nothing) Then
                    reader.Dispose
                End If
                If (stream IsNot Nothing) Then
                    stream.Dispose
                End If
            End Try
            Return serialized
        End Function

        Public Overridable Function Serialize() As String
            Return Serialize(System.Text.Encoding.UTF8)
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As configurationType, ByRef exception As System.Exception) As Boolean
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

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As configurationType) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Root element must be &lt;configurationType&gt;; a &lt;configuration&gt; element from a
        ''' document is rejected.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As configurationType
            Dim reader As System.IO.StringReader = Nothing
            Try
                reader = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)), configurationType)
            Finally
                If (reader IsNot Nothing) Then
                    reader.Dispose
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
        ''' Builds the XML for the configuration and every nested reference before the file is
        ''' opened, so an existing file survives a serialization failure.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
            Dim writer As System.IO.StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize(encoding)
                writer = New System.IO.StreamWriter(fileName, False, encoding)
                writer.WriteLine(xmlString)
                writer.Close
            Finally
                If (writer IsNot Nothing) Then
                    writer.Dispose
                End If
            End Try
        End Sub

        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As configurationType, ByRef exception As System.Exception) As Boolean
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

        Public Shared Function Load(ByVal fileName As String, ByRef obj As configurationType, ByRef exception As System.Exception) As Boolean
            Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Shared Function Load(ByVal fileName As String, ByRef obj As configurationType) As Boolean
            Dim exception As System.Exception = Nothing
            Return Load(fileName, obj, exception)
        End Function

        Public Shared Function Load(ByVal fileName As String) As configurationType
            Return Load(fileName, System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Reads the whole file, releases it, then parses it with this class's Deserialize.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As configurationType
            Dim file As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New System.IO.StreamReader(file, encoding)
                Dim xmlString As String = sr.ReadToEnd
                sr.Close
                file.Close
                Return Deserialize(xmlString)
            Finally
                If (file IsNot Nothing) Then
                    file.Dispose
                End If
                If (sr IsNot Nothing) Then
                    sr.Dispose
                End If
            End Try
        End Function
    End Class

End Namespace
