' Provides XML mappings for a list of property definitions and for a single definition, each
' definition made of four text attributes. ArrayOfPropertyDefinition is the root for a whole list,
' and its items are written directly under it using the PropertyDefinition mapping. Both classes
' have the same set of members: a private serializer built on first use, Serialize and Save to
' produce text or a file, Deserialize and Load to read them back, and Try-style overloads that
' report failure through a Boolean and an exception.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Namespace MaterialExportXml

<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.eficad.com//SWOODMat"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=true)>  _
Public Class ArrayOfPropertyDefinition
    
    ''' <summary>
    ''' No wrapper element is used, so a list of three items becomes three PropertyDefinition
    ''' elements side by side under the root; a Nothing list writes none.
    ''' </summary>
    Private propertyDefinitionField As System.Collections.Generic.List(Of PropertyDefinition)
    
    ''' <summary>
    ''' IsNullable:=true means a Nothing entry is still written, as a PropertyDefinition element
    ''' marked xsi:nil, so the entry count and positions survive a round trip.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("PropertyDefinition", IsNullable:=true)>  _
    Public Property PropertyDefinition() As System.Collections.Generic.List(Of PropertyDefinition)
        Get
            Return Me.propertyDefinitionField
        End Get
        Set
            Me.propertyDefinitionField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Separate from PropertyDefinition's own serializer: this one expects an
    ''' ArrayOfPropertyDefinition root, so each class parses only XML whose root is its own element.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ArrayOfPropertyDefinition))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Rewinds the memory stream after serializing so ReadToEnd sees the whole XML; without the
    ''' Seek the result would be empty.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream()
            Serializer.Serialize(ms, Me)
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms)
            Return sr.ReadToEnd
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
            If ms IsNot Nothing Then
                ms.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' On failure obj is left Nothing and exception holds the cause. For example, text holding a
    ''' single PropertyDefinition root fails here because its root is not ArrayOfPropertyDefinition.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ArrayOfPropertyDefinition, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = ArrayOfPropertyDefinition.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Discards the exception, so the caller sees only whether obj was filled.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ArrayOfPropertyDefinition) As Boolean
        Dim exception As System.Exception = Nothing
        Return ArrayOfPropertyDefinition.Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Each call wraps the string in a fresh XmlReader and uses the shared serializer; malformed
    ''' XML or a wrong root element throws InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ArrayOfPropertyDefinition
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Return CType(ArrayOfPropertyDefinition.Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ArrayOfPropertyDefinition)
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns False instead of throwing on IO errors such as an unwritable path, with exception
    ''' holding the cause.
    ''' </summary>
    Public Overridable Function Save(ByVal fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            Save(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Overwrites any existing file and writes a trailing newline after the XML text.
    ''' </summary>
    Public Overridable Sub Save(ByVal fileName As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize()
            Dim info As New System.IO.FileInfo(fileName)
            sw = info.CreateText
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If sw IsNot Nothing Then
                sw.Dispose()
            End If
        End Try
    End Sub

    Public Shared Function Load(ByVal fileName As String, ByRef obj As ArrayOfPropertyDefinition, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = ArrayOfPropertyDefinition.Load(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Load(ByVal fileName As String, ByRef obj As ArrayOfPropertyDefinition) As Boolean
        Dim exception As System.Exception = Nothing
        Return ArrayOfPropertyDefinition.Load(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Reads the whole file before parsing, so a missing file throws from the FileStream
    ''' constructor and bad content throws from Deserialize.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String) As ArrayOfPropertyDefinition
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New System.IO.StreamReader(file)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()
            Return ArrayOfPropertyDefinition.Deserialize(xml)
        Finally
            If file IsNot Nothing Then
                file.Dispose()
            End If
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function
End Class

''' <summary>
''' One definition made of four string attributes, which can be serialized as a root of its own or
''' appear as an item inside ArrayOfPropertyDefinition.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.eficad.com//SWOODMat"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=true)>  _
Public Class PropertyDefinition
    
    ''' <summary>
    ''' Every member here is a String, so a value never set is Nothing and its attribute is left
    ''' out, while an empty string is written as Name="" and reads back as "".
    ''' </summary>
    Private nameField As String
    
    Private descriptionField As String
    
    Private defaultValueField As String
    
    Private typeField As String
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Kept as raw text, like Type; no code here converts it or checks it against Type.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property DefaultValue() As String
        Get
            Return Me.defaultValueField
        End Get
        Set
            Me.defaultValueField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Type() As String
        Get
            Return Me.typeField
        End Get
        Set
            Me.typeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Expects a lone PropertyDefinition root; a file holding a list must be read with
    ''' ArrayOfPropertyDefinition instead.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(PropertyDefinition))
            End If
            Return sSerializer
        End Get
    End Property

    Public Overridable Function Serialize() As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream()
            Serializer.Serialize(ms, Me)
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms)
            Return sr.ReadToEnd
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
            If ms IsNot Nothing Then
                ms.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Clears obj and exception first, so a failed parse leaves obj Nothing and returns False.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As PropertyDefinition, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = PropertyDefinition.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As PropertyDefinition) As Boolean
        Dim exception As System.Exception = Nothing
        Return PropertyDefinition.Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As PropertyDefinition
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Return CType(PropertyDefinition.Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), PropertyDefinition)
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function Save(ByVal fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            Save(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Calls the Overridable Serialize, so an override of it also changes the file content; the
    ''' file is overwritten and ends with a newline.
    ''' </summary>
    Public Overridable Sub Save(ByVal fileName As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize()
            Dim info As New System.IO.FileInfo(fileName)
            sw = info.CreateText
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If sw IsNot Nothing Then
                sw.Dispose()
            End If
        End Try
    End Sub

    Public Shared Function Load(ByVal fileName As String, ByRef obj As PropertyDefinition, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = PropertyDefinition.Load(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Load(ByVal fileName As String, ByRef obj As PropertyDefinition) As Boolean
        Dim exception As System.Exception = Nothing
        Return PropertyDefinition.Load(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Opens the file read-only, reads all of its text, and passes it to Deserialize, so the same
    ''' root-element rule applies.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String) As PropertyDefinition
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New System.IO.StreamReader(file)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()
            Return PropertyDefinition.Deserialize(xml)
        Finally
            If file IsNot Nothing Then
                file.Dispose()
            End If
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function
End Class
End Namespace
