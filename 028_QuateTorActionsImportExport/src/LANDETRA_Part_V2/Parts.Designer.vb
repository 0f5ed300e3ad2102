Option Strict On
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.ComponentModel

Namespace LANDETRA_Part_V2
        
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=false)>  _
    Partial Public Class Parts
        
        Private partField As List(Of PartsPart)
        
        Public Sub New()
            MyBase.New
            Me.partField = New List(Of PartsPart)()
        End Sub
        
        <System.Xml.Serialization.XmlElementAttribute("Part")>  _
        Public Property Part() As List(Of PartsPart)
            Get
                Return Me.partField
            End Get
            Set
                Me.partField = value
            End Set
        End Property
        
        #Region "Serialize/Deserialize"
        '''<summary>
        '''Serializes current Parts object into an XML document
        '''</summary>
        '''<param name="encoding">The encoding used to convert from string to byte array</param>
        '''<returns>string XML value</returns>
        Public Overridable Function Serialize(encoding As System.Text.Encoding) As String
            Dim sr As Global.System.IO.StreamReader = Nothing
            Dim mem As Global.System.IO.MemoryStream = Nothing
            Try
                mem = New Global.System.IO.MemoryStream
                Dim settings As Global.System.Xml.XmlWriterSettings = New Global.System.Xml.XmlWriterSettings
                settings.Encoding = encoding
                Dim xmlWriter As Global.System.Xml.XmlWriter = Global.System.Xml.XmlWriter.Create(mem, settings)
                Serializer.Serialize(xmlWriter, Me)
                mem.Seek(0, System.IO.SeekOrigin.Begin)
                sr = New System.IO.StreamReader(mem, encoding)
                Return sr.ReadToEnd
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose
                End If
                If (Not (mem) Is Nothing) Then
                    mem.Dispose
                End If
            End Try
        End Function
        
        '''<summary>
        '''Serializes current Parts object into an XML document
        '''</summary>
        '''<returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Return Me.Serialize(System.Text.Encoding.BigEndianUnicode)
        End Function
        
        '''<summary>
        '''Deserializes workflow markup into a Parts object
        '''</summary>
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output Parts object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As Parts, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Parts.Deserialize(xml)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function
        
        Public Shared Function Deserialize(xml As String, ByRef obj As Parts) As Boolean
            Dim exception As Global.System.Exception = Nothing
            Return Parts.Deserialize(xml, obj, exception)
        End Function
        
        Public Shared Function Deserialize(xml As String) As Parts
            Dim stream As Global.System.IO.StringReader = Nothing
            Try
                stream = New Global.System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(Global.System.Xml.XmlReader.Create(stream)),Parts)
            Finally
                If (Not (stream) Is Nothing) Then
                    stream.Dispose
                End If
            End Try
        End Function
        
        '''<summary>
        '''Serializes current Parts object into file
        '''</summary>
        '''<param name="fileName">full path of output xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can serialize and save into file; otherwise, false</returns>
        Public  Overridable Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Me.SaveToFile(fileName,encoding)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function
        
        Public  Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
            Return Me.SaveToFile(fileName, System.Text.Encoding.BigEndianUnicode, exception)
        End Function
        
        Public  Overridable Sub SaveToFile(fileName As String)
            Me.SaveToFile(fileName, System.Text.Encoding.BigEndianUnicode)
        End Sub
        
        Public  Overridable Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
            Dim sr As Global.System.IO.StreamWriter = Nothing
            Try
                Dim xmlString As String = Me.Serialize(encoding)
                sr = New Global.System.IO.StreamWriter(fileName, false, encoding)
                sr.WriteLine(xmlString)
                sr.Close
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose
                End If
            End Try
        End Sub
        
        '''<summary>
        '''Deserializes xml markup from file into a Parts object
        '''</summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output Parts object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As Parts, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Parts.LoadFromFile(fileName,encoding)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As Parts, ByRef exception As System.Exception) As Boolean
            Return Parts.LoadFromFile(fileName, System.Text.Encoding.BigEndianUnicode, obj, exception)
        End Function
        
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As Parts) As Boolean
            Dim exception As Global.System.Exception = Nothing
            Return Parts.LoadFromFile(fileName, obj, exception)
        End Function
        
        Public Shared Function LoadFromFile(fileName As String) As Parts
            Return LoadFromFile(fileName, System.Text.Encoding.BigEndianUnicode)
        End Function
        
        Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As Parts
            Dim file As Global.System.IO.FileStream = Nothing
            Dim sr As Global.System.IO.StreamReader = Nothing
            Try
                file = New Global.System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read )
                sr = New Global.System.IO.StreamReader(file, encoding)
                Dim xmlString As String = sr.ReadToEnd
                sr.Close
                file.Close
                Return Parts.Deserialize(xmlString)
            Finally
                If (Not (file) Is Nothing) Then
                    file.Dispose
                End If
                If (Not (sr) Is Nothing) Then
                    sr.Dispose
                End If
            End Try
        End Function
        
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
        
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (Parts.sSerializer Is Nothing) Then
                    Parts.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Parts))
                End If
                Return Parts.sSerializer
            End Get
        End Property
        #End Region
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
    Partial Public Class PartsPart
        
        Private propertiesField As List(Of PartsPartPartProperty)
        
        Public Sub New()
            MyBase.New
            Me.propertiesField = New List(Of PartsPartPartProperty)()
        End Sub
        
        <System.Xml.Serialization.XmlArrayItemAttribute("PartProperty", IsNullable:=false)>  _
        Public Property Properties() As List(Of PartsPartPartProperty)
            Get
                Return Me.propertiesField
            End Get
            Set
                Me.propertiesField = value
            End Set
        End Property
        
        #Region "Serialize/Deserialize"
        '''<summary>
        '''Serializes current PartsPart object into an XML document
        '''</summary>
        '''<param name="encoding">The encoding used to convert from string to byte array</param>
        '''<returns>string XML value</returns>
        Public Overridable Function Serialize(encoding As System.Text.Encoding) As String
            Dim sr As Global.System.IO.StreamReader = Nothing
            Dim mem As Global.System.IO.MemoryStream = Nothing
            Try
                mem = New Global.System.IO.MemoryStream
                Dim settings As Global.System.Xml.XmlWriterSettings = New Global.System.Xml.XmlWriterSettings
                settings.Encoding = encoding
                Dim xmlWriter As Global.System.Xml.XmlWriter = Global.System.Xml.XmlWriter.Create(mem, settings)
                Serializer.Serialize(xmlWriter, Me)
                mem.Seek(0, System.IO.SeekOrigin.Begin)
                sr = New System.IO.StreamReader(mem, encoding)
                Return sr.ReadToEnd
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose
                End If
                If (Not (mem) Is Nothing) Then
                    mem.Dispose
                End If
            End Try
        End Function
        
        '''<summary>
        '''Serializes current PartsPart object into an XML document
        '''</summary>
        '''<returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Return Me.Serialize(System.Text.Encoding.BigEndianUnicode)
        End Function
        
        '''<summary>
        '''Deserializes workflow markup into a PartsPart object
        '''</summary>
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output PartsPart object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As PartsPart, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = PartsPart.Deserialize(xml)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function
        
        Public Shared Function Deserialize(xml As String, ByRef obj As PartsPart) As Boolean
            Dim exception As Global.System.Exception = Nothing
            Return PartsPart.Deserialize(xml, obj, exception)
        End Function
        
        Public Shared Function Deserialize(xml As String) As PartsPart
            Dim stream As Global.System.IO.StringReader = Nothing
            Try
                stream = New Global.System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(Global.System.Xml.XmlReader.Create(stream)),PartsPart)
            Finally
                If (Not (stream) Is Nothing) Then
                    stream.Dispose
                End If
            End Try
        End Function
        
        '''<summary>
        '''Serializes current PartsPart object into file
        '''</summary>
        '''<param name="fileName">full path of output xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can serialize and save into file; otherwise, false</returns>
        Public  Overridable Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Me.SaveToFile(fileName,encoding)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function
        
        Public  Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
            Return Me.SaveToFile(fileName, System.Text.Encoding.BigEndianUnicode, exception)
        End Function
        
        Public  Overridable Sub SaveToFile(fileName As String)
            Me.SaveToFile(fileName, System.Text.Encoding.BigEndianUnicode)
        End Sub
        
        Public  Overridable Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
            Dim sr As Global.System.IO.StreamWriter = Nothing
            Try
                Dim xmlString As String = Me.Serialize(encoding)
                sr = New Global.System.IO.StreamWriter(fileName, false, encoding)
                sr.WriteLine(xmlString)
                sr.Close
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose
                End If
            End Try
        End Sub
        
        '''<summary>
        '''Deserializes xml markup from file into a PartsPart object
        '''</summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output PartsPart object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As PartsPart, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = PartsPart.LoadFromFile(fileName,encoding)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function
        
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As PartsPart, ByRef exception As System.Exception) As Boolean
            Return PartsPart.LoadFromFile(fileName, System.Text.Encoding.BigEndianUnicode, obj, exception)
        End Function
        
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As PartsPart) As Boolean
            Dim exception As Global.System.Exception = Nothing
            Return PartsPart.LoadFromFile(fileName, obj, exception)
        End Function
        
        Public Shared Function LoadFromFile(fileName As String) As PartsPart
            Return LoadFromFile(fileName, System.Text.Encoding.BigEndianUnicode)
        End Function
        
        Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As PartsPart
            Dim file As Global.System.IO.FileStream = Nothing
            Dim sr As Global.System.IO.StreamReader = Nothing
            Try
                file = New Global.System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read )
                sr = New Global.System.IO.StreamReader(file, encoding)
                Dim xmlString As String = sr.ReadToEnd
                sr.Close
                file.Close
                Return PartsPart.Deserialize(xmlString)
            Finally
                If (Not (file) Is Nothing) Then
                    file.Dispose
                End If
                If (Not (sr) Is Nothing) Then
                    sr.Dispose
                End If
            End Try
        End Function
        
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
        
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (PartsPart.sSerializer Is Nothing) Then
                    PartsPart.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(PartsPart))
                End If
                Return PartsPart.sSerializer
            End Get
        End Property
        #End Region
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
    Partial Public Class PartsPartPartProperty
        
        Private propertyIndexField As Byte
        
        Private valueField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property PropertyIndex() As Byte
            Get
                Return Me.propertyIndexField
            End Get
            Set
                Me.propertyIndexField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
        
        #Region "Serialize/Deserialize"
        '''<summary>
        '''Serializes current PartsPartPartProperty object into an XML document
        '''</summary>
        '''<param name="encoding">The encoding used to convert from string to byte array</param>
        '''<returns>string XML value</returns>
        Public Overridable Function Serialize(encoding As System.Text.Encoding) As String
            Dim sr As Global.System.IO.StreamReader = Nothing
            Dim mem As Global.System.IO.MemoryStream = Nothing
            Try
                mem = New Global.System.IO.MemoryStream
                Dim settings As Global.System.Xml.XmlWriterSettings = New Global.System.Xml.XmlWriterSettings
                settings.Encoding = encoding
                Dim xmlWriter As Global.System.Xml.XmlWriter = Global.System.Xml.XmlWriter.Create(mem, settings)
                Serializer.Serialize(xmlWriter, Me)
                mem.Seek(0, System.IO.SeekOrigin.Begin)
                sr = New System.IO.StreamReader(mem, encoding)
                Return sr.ReadToEnd
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose
                End If
                If (Not (mem) Is Nothing) Then
                    mem.Dispose
                End If
            End Try
        End Function
        
        '''<summary>
        '''Serializes current PartsPartPartProperty object into an XML document
        '''</summary>
        '''<returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Return Me.Serialize(System.Text.Encoding.BigEndianUnicode)
        End Function
        
        '''<summary>
        '''Deserializes workflow markup into a PartsPartPartProperty object
        '''</summary>
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output PartsPartPartProperty object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As PartsPartPartProperty, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = PartsPartPartProperty.Deserialize(xml)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function
        
        Public Shared Function Deserialize(xml As String, ByRef obj As PartsPartPartProperty) As Boolean
            Dim exception As Global.System.Exception = Nothing
            Return PartsPartPartProperty.Deserialize(xml, obj, exception)
        End Function
        
        Public Shared Function Deserialize(xml As String) As PartsPartPartProperty
            Dim stream As Global.System.IO.StringReader = Nothing
            Try
                stream = New Global.System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(Global.System.Xml.XmlReader.Create(stream)),PartsPartPartProperty)
            Finally
                If (Not (stream) Is Nothing) Then
                    stream.Dispose
                End If
            End Try
        End Function
        
        '''<summary>
        '''Serializes current PartsPartPartProperty object into file
        '''</summary>
        '''<param name="fileName">full path of output xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can serialize and save into file; otherwise, false</returns>
        Public  Overridable Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Me.SaveToFile(fileName,encoding)
                Return true
            Catch ex As System.Exception
                exception = ex
                Return false
            End Try
        End Function
        
        Public  Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
            Return Me.SaveToFile(fileName, System.Text.Encoding.BigEndianUnicode, exception)
        End Function
        
        Public  Overridable Sub SaveToFile(fileName As String)
            Me.SaveToFile(fileName, System.Text.Encoding.BigEndianUnicode)
        End Sub
        
        Public  Overridable Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
            Dim sr As Global.System.IO.StreamWriter = Nothing
            Try
                Dim xmlString As String = Me.Serialize(encoding)
                sr = New Global.System.IO.StreamWriter(fileName, false, encoding)
                sr.WriteLine(xmlString)
                sr.Close
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose
                End If
            End Try
        End Sub
        
        '''<summary>
        '''Deserializes xml markup from file into a PartsPartPartProperty object
        '''</summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output PartsPartPartProperty object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As PartsPartPartProperty, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = PartsPartPartProperty.LoadFromFile(fileName,encoding)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As PartsPartPartProperty, ByRef exception As System.Exception) As Boolean
            Return PartsPartPartProperty.LoadFromFile(fileName, System.Text.Encoding.BigEndianUnicode, obj, exception)
        End Function
        
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As PartsPartPartProperty) As Boolean
            Dim exception As Global.System.Exception = Nothing
            Return PartsPartPartProperty.LoadFromFile(fileName, obj, exception)
        End Function
        
        Public Shared Function LoadFromFile(fileName As String) As PartsPartPartProperty
            Return LoadFromFile(fileName, System.Text.Encoding.BigEndianUnicode)
        End Function
        
        Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As PartsPartPartProperty
            Dim file As Global.System.IO.FileStream = Nothing
            Dim sr As Global.System.IO.StreamReader = Nothing
            Try
                file = New Global.System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read )
                sr = New Global.System.IO.StreamReader(file, encoding)
                Dim xmlString As String = sr.ReadToEnd
                sr.Close
                file.Close
                Return PartsPartPartProperty.Deserialize(xmlString)
            Finally
                If (Not (file) Is Nothing) Then
                    file.Dispose
                End If
                If (Not (sr) Is Nothing) Then
                    sr.Dispose
                End If
            End Try
        End Function
        
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
        
        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If (PartsPartPartProperty.sSerializer Is Nothing) Then
                    PartsPartPartProperty.sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(PartsPartPartProperty))
                End If
                Return PartsPartPartProperty.sSerializer
            End Get
        End Property
        #End Region
    End Class
    
End Namespace
