' Serializes a list of documentType entries to and from XML, both as strings and as files.
' Serialize writes through an XmlWriter into memory and decodes the result with the same encoding.
' Save calls Serialize and writes the string out, and Load reads a file and passes its text to
' Deserialize. A single XmlSerializer, created on first use, is shared by all instances. Each
' throwing operation has Boolean overloads that catch any exception and return False, optionally
' passing the exception back ByRef.
Imports System.IO
Imports System.Xml.Serialization

Namespace AMS.PDM

    <Serializable(),
     System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.4084.0"),
     System.ComponentModel.DesignerCategory("code"),
     XmlRoot([Namespace]:="", IsNullable:=True)>
    Public Class referencesType

        ''' <summary>
        ''' Set to an empty list by the constructor, so callers can Add entries without a null
        ''' check. The setter can still replace the list, including with Nothing.
        ''' </summary>
        Private documentField As List(Of documentType)

        Private Shared sSerializer As XmlSerializer

        Public Sub New()
            Me.documentField = New List(Of documentType)()
        End Sub

        <XmlElement("document")>
        Public Property document() As List(Of documentType)
            Get
                Return Me.documentField
            End Get
            Set(ByVal value As List(Of documentType))
                Me.documentField = value
            End Set
        End Property

        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                ' Built once, on the first access, and returned unchanged afterwards.
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(referencesType))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Writes the object into a MemoryStream, rewinds it, and decodes the bytes back with the
        ''' same encoding that was used to write them.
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
                ' Without this rewind, ReadToEnd would start past the written bytes and return an
                ' empty string.
                stream.Seek(0, SeekOrigin.Begin)
                reader = New StreamReader(stream, encoding)
                Return reader.ReadToEnd()
            Finally
                ' Disposes the reader first and then the stream it wraps. A second dispose of the
                ' stream has no further effect.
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
        ''' Resets obj and exception before trying. A parse failure therefore returns False with obj
        ''' Nothing and the cause in exception.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As referencesType, ByRef exception As System.Exception) As Boolean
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
        ''' Drops the exception, for callers that only need to know success or failure.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As referencesType) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Wraps the string in an XmlReader for the shared serializer. Bad XML, or a root element
        ''' other than referencesType, raises an exception here.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As referencesType
            Dim reader As StringReader = Nothing
            Try
                reader = New StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)), referencesType)
            Finally
                If (reader IsNot Nothing) Then
                    reader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Reports any write failure as False plus the exception instead of throwing.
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
        ''' Serialization happens before the file is opened, so an error there does not truncate an
        ''' existing file. The file is then replaced (append False), written in the encoding named
        ''' in its declaration, and ends with a line break from WriteLine.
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
        ''' obj is cleared up front, so it stays Nothing whenever opening, reading or parsing fails.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As referencesType, ByRef exception As System.Exception) As Boolean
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

        Public Shared Function Load(ByVal fileName As String, ByRef obj As referencesType, ByRef exception As System.Exception) As Boolean
            Return Load(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Shared Function Load(ByVal fileName As String, ByRef obj As referencesType) As Boolean
            Dim exception As System.Exception = Nothing
            Return Load(fileName, obj, exception)
        End Function

        Public Shared Function Load(ByVal fileName As String) As referencesType
            Return Load(fileName, System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Opens the file read-only, and a missing file throws. The text is decoded with the given
        ''' encoding, which should match the one Save used.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As referencesType
            Dim stream As FileStream = Nothing
            Dim reader As StreamReader = Nothing
            Try
                stream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                reader = New StreamReader(stream, encoding)
                Dim xmlString As String = reader.ReadToEnd()
                ' Releases the file before parsing. The Finally block only has work to do when
                ' reading throws first.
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
