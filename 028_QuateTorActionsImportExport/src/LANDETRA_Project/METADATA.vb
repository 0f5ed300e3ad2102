' Converts a flat list of name/value pairs to and from XML through XmlSerializer, with METADATA as
' the document root holding METADATAProperty entries. Both classes follow the same path: Serialize
' writes through an XmlWriter into a memory stream and reads it back as a string, Deserialize
' parses a string, and the file methods wrap those two around a StreamWriter or a FileStream. Each
' class builds one serializer on first use, keeps it in a shared field and reuses it for all its
' instances. Every operation has a throwing form and Boolean forms that catch the exception and
' hand it back by reference. Overloads without an encoding use UTF-8.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

Namespace LANDETRA_Project
''' <summary>
''' The root element takes the class name and no XML namespace, so documents read by Deserialize
''' must use that name with no namespace.
''' </summary>
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.0.30319.34234"), _
 DesignerCategory("code"), _
 XmlType(AnonymousType:=True), _
 XmlRoot([Namespace]:="", IsNullable:=False)> _
Public Class METADATA
    ''' <summary>
    ''' Backing list for PropertiesCollection. The constructor sets it to an empty list, so callers
    ''' can Add entries straight away without assigning a list first.
    ''' </summary>
    Private propertiesCollectionField As List(Of METADATAProperty)
    
    Public Sub New()
        MyBase.New
        Me.propertiesCollectionField = New List(Of METADATAProperty)
    End Sub
    
    ''' <summary>
    ''' Each entry is written as a Property element nested inside a PropertiesCollection element,
    ''' and the same names are expected when reading. With IsNullable false, a Nothing entry is not
    ''' written as a nil element.
    ''' </summary>
    <XmlArrayItem("Property", IsNullable:=false)>  _
    Public Property PropertiesCollection() As List(Of METADATAProperty)
        Get
            Return Me.propertiesCollectionField
        End Get
        Set
            Me.propertiesCollectionField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Creating an XmlSerializer is costly, so it is built on the first call and kept in
    ''' sSerializer for every later Serialize and Deserialize of this type.
    ''' </summary>
    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If (METADATA.sSerializer Is Nothing) Then
                METADATA.sSerializer = New XmlSerializer(GetType(METADATA))
            End If
            Return METADATA.sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' The encoding sets both the bytes the writer produces and the name in the XML declaration.
    ''' The StreamReader decodes with the same encoding, so the returned string matches what was
    ''' written.
    ''' </summary>
    Public Overridable Function Serialize(ByVal encoding As Encoding) As String
        Dim result As String
        Dim sr As StreamReader = Nothing
        Dim mstream As MemoryStream = Nothing
        Try 
            mstream = New MemoryStream
            Dim xws As XmlWriterSettings = New XmlWriterSettings
            xws.Encoding = encoding
            Dim xwr As XmlWriter = XmlWriter.Create(mstream, xws)
            METADATA.Serializer.Serialize(xwr, Me)
            ' After writing, the position is at the end of the stream, and without rewinding
            ' ReadToEnd would return an empty string.
            mstream.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(mstream, encoding)
            result = sr.ReadToEnd
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
            If (Not (mstream) Is Nothing) Then
                mstream.Dispose
            End If
        End Try
        Return result
    End Function
    
    Public Overridable Function Serialize() As String
        Return Me.Serialize(Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Both ByRef outputs are cleared first. A False result therefore always leaves obj as Nothing
    ''' with the failure in exception, and True leaves exception as Nothing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As METADATA, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try 
            obj = METADATA.Deserialize(xml)
            Return true
        Catch ex As Exception
            exception = ex
            Return false
        End Try
    End Function
    
    ''' <summary>
    ''' Same as the three-argument form, but the caught exception is dropped and only the Boolean
    ''' remains.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As METADATA) As Boolean
        Dim exception As Exception = Nothing
        Return METADATA.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' Any parse or mapping failure, such as a wrong root element name, propagates to the caller,
    ''' and the StringReader is disposed on both paths. Because the reader works on characters, the
    ''' encoding named in the XML declaration plays no part here.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As METADATA
        Dim sr As StringReader = Nothing
        Try 
            sr = New StringReader(xml)
            Dim xr As XmlReader = XmlReader.Create(sr)
            Return CType(METADATA.Serializer.Deserialize(xr),METADATA)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Turns any failure of the throwing SaveToFile, whether in serializing or in file access, into
    ''' a False result with the exception returned.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try 
            Me.SaveToFile(fileName, encoding)
            Return true
        Catch ex As Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return Me.SaveToFile(fileName, Encoding.UTF8, exception)
    End Function
    
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' Serializing comes first, so if it throws the target file is never opened. Only after that is
    ''' the file created or truncated, because append is False.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim sw As StreamWriter = Nothing
        Try 
            Dim xml As String = Me.Serialize(encoding)
            
            sw = New StreamWriter(fileName, false, encoding)
            ' Removes the xsd and xsi namespace declarations that the serializer adds to the root
            ' element. The match includes the leading space and this exact order, so declarations
            ' with other spacing or order stay in the text.
            Dim Xmlns As String = " xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"""
            xml = xml.Replace(Xmlns,String.Empty)
            ' WriteLine adds a line terminator after the document, so the file ends with a
            ' newline.
            sw.WriteLine(xml)
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub
    
    ''' <summary>
    ''' Wraps the throwing LoadFromFile. A missing file, unreadable text or a mapping error all end
    ''' as False with obj Nothing.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As METADATA, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try 
            obj = METADATA.LoadFromFile(fileName, encoding)
            Return true
        Catch ex As Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As METADATA, ByRef exception As Exception) As Boolean
        Return METADATA.LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As METADATA) As Boolean
        Dim exception As Exception = Nothing
        Return METADATA.LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As METADATA
        Return METADATA.LoadFromFile(fileName, Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' FileMode.Open requires an existing file, so a missing path throws. The whole file is read
    ''' into a string and passed to Deserialize. The bytes are therefore decoded by the encoding
    ''' argument, not by the declaration inside the XML.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As METADATA
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try 
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            ' Closing here releases the file before parsing starts. The Dispose calls in Finally
            ' cover the path where opening or reading throws.
            sr.Close
            fs.Close
            Return METADATA.Deserialize(xml)
        Finally
            If (Not (fs) Is Nothing) Then
                fs.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Shared cache behind the Serializer property. It stays Nothing until the first serialize or
    ''' deserialize call.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
End Class

''' <summary>
''' A single name/value pair. Inside a METADATA document it appears as a Property element; saved on
''' its own with SaveToFile, it becomes the root element of its own file.
''' </summary>
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.0.30319.34234"), _
 DesignerCategory("code"), _
 XmlType(AnonymousType:=True)> _
Public Class METADATAProperty
    ''' <summary>
    ''' Both fields are exposed by public properties that have no XML attributes, so each is written
    ''' as a child element named after its property.
    ''' </summary>
    Private userPropNameField As String
    
    Private valueField As String
    
    Public Property UserPropName() As String
        Get
            Return Me.userPropNameField
        End Get
        Set
            Me.userPropNameField = value
        End Set
    End Property
    
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property
    
    ''' <summary>
    ''' This cache is separate from the one in METADATA because each XmlSerializer is built for one
    ''' root type.
    ''' </summary>
    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If (METADATAProperty.sSerializer Is Nothing) Then
                METADATAProperty.sSerializer = New XmlSerializer(GetType(METADATAProperty))
            End If
            Return METADATAProperty.sSerializer
        End Get
    End Property
    
    ''' <summary>
    ''' Same round trip as METADATA.Serialize, but with this pair as the root element.
    ''' </summary>
    Public Overridable Function Serialize(ByVal encoding As Encoding) As String
        Dim result As String
        Dim sr As StreamReader = Nothing
        Dim mstream As MemoryStream = Nothing
        Try 
            mstream = New MemoryStream
            Dim xws As XmlWriterSettings = New XmlWriterSettings
            xws.Encoding = encoding
            Dim xwr As XmlWriter = XmlWriter.Create(mstream, xws)
            METADATAProperty.Serializer.Serialize(xwr, Me)
            ' Rewinding is needed here for the same reason as in METADATA.Serialize; otherwise the
            ' read returns nothing.
            mstream.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(mstream, encoding)
            result = sr.ReadToEnd
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
            If (Not (mstream) Is Nothing) Then
                mstream.Dispose
            End If
        End Try
        Return result
    End Function
    
    Public Overridable Function Serialize() As String
        Return Me.Serialize(Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Clears obj and exception before trying. On False, obj is Nothing and exception holds the
    ''' parse failure.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As METADATAProperty, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try 
            obj = METADATAProperty.Deserialize(xml)
            Return true
        Catch ex As Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As METADATAProperty) As Boolean
        Dim exception As Exception = Nothing
        Return METADATAProperty.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' The input must have this class's root element. A Property element taken from inside a
    ''' METADATA document must be extracted as its own document first.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As METADATAProperty
        Dim sr As StringReader = Nothing
        Try 
            sr = New StringReader(xml)
            Dim xr As XmlReader = XmlReader.Create(sr)
            Return CType(METADATAProperty.Serializer.Deserialize(xr),METADATAProperty)
        Finally
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
    
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try 
            Me.SaveToFile(fileName, encoding)
            Return true
        Catch ex As Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return Me.SaveToFile(fileName, Encoding.UTF8, exception)
    End Function
    
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Me.SaveToFile(fileName, Encoding.UTF8)
    End Sub
    
    ''' <summary>
    ''' Unlike METADATA.SaveToFile, this keeps the schema namespace declarations. The stream is
    ''' opened with the passed encoding, which the declaration also names.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim sw As StreamWriter = Nothing
        Try 
            Dim xml As String = Me.Serialize(encoding)
            
            ' The file is created or overwritten only after serialization has succeeded.
            sw = New StreamWriter(fileName, false, encoding)
            sw.WriteLine(xml)
            sw.Close
        Finally
            If (Not (sw) Is Nothing) Then
                sw.Dispose
            End If
        End Try
    End Sub
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As METADATAProperty, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try 
            obj = METADATAProperty.LoadFromFile(fileName, encoding)
            Return true
        Catch ex As Exception
            exception = ex
            Return false
        End Try
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As METADATAProperty, ByRef exception As Exception) As Boolean
        Return METADATAProperty.LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As METADATAProperty) As Boolean
        Dim exception As Exception = Nothing
        Return METADATAProperty.LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(ByVal fileName As String) As METADATAProperty
        Return METADATAProperty.LoadFromFile(fileName, Encoding.UTF8)
    End Function
    
    ''' <summary>
    ''' Reads the file the same way as METADATA.LoadFromFile and has the same failure cases, but
    ''' expects a single pair as the root element.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As METADATAProperty
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try 
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, encoding)
            Dim xml As String = sr.ReadToEnd
            sr.Close
            fs.Close
            Return METADATAProperty.Deserialize(xml)
        Finally
            If (Not (fs) Is Nothing) Then
                fs.Dispose
            End If
            If (Not (sr) Is Nothing) Then
                sr.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Shared cache for this type's serializer. It stays Nothing until first use.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
End Class
End Namespace
