' Converts a shape record to and from XML: its Properties list becomes a nested element and every
' scalar value becomes an attribute of the Shape root. Serialize, Save, Deserialize and Load move
' it between object, string and file. Try-style overloads turn exceptions into a False result. All
' of them go through one serializer built on first use.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Namespace MaterialExportXml

<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.eficad.com//SWOODMat"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=true)>  _
Public Class Shape
    
    ''' <summary>
    ''' The only member written as an element; a Nothing list writes no Properties element at all.
    ''' </summary>
    Private propertiesField As System.Collections.Generic.List(Of [Property])
    
    Private nameField As String
    
    ''' <summary>
    ''' A Long value type, so it is written even when 0, and a missing ID attribute reads back as 0.
    ''' </summary>
    Private idField As Long
    
    Private descriptionField As String
    
    Private pathField As String
    
    ''' <summary>
    ''' The six Double attributes from Top_LX to Bottom_Radius are always written, even when 0. They
    ''' are formatted through XmlConvert, so 2.5 becomes "2.5" under any locale.
    ''' </summary>
    Private top_LXField As Double
    
    Private top_LYField As Double
    
    Private top_RadiusField As Double
    
    Private bottom_LXField As Double
    
    Private bottom_LYField As Double
    
    Private bottom_RadiusField As Double
    
    Public Property Properties() As System.Collections.Generic.List(Of [Property])
        Get
            Return Me.propertiesField
        End Get
        Set
            Me.propertiesField = value
        End Set
    End Property
    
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
    Public Property ID() As Long
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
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
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Path() As String
        Get
            Return Me.pathField
        End Get
        Set
            Me.pathField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Top_LX() As Double
        Get
            Return Me.top_LXField
        End Get
        Set
            Me.top_LXField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Top_LY() As Double
        Get
            Return Me.top_LYField
        End Get
        Set
            Me.top_LYField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Top_Radius() As Double
        Get
            Return Me.top_RadiusField
        End Get
        Set
            Me.top_RadiusField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Bottom_LX() As Double
        Get
            Return Me.bottom_LXField
        End Get
        Set
            Me.bottom_LXField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Bottom_LY() As Double
        Get
            Return Me.bottom_LYField
        End Get
        Set
            Me.bottom_LYField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Bottom_Radius() As Double
        Get
            Return Me.bottom_RadiusField
        End Get
        Set
            Me.bottom_RadiusField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Shared by every Shape and built once on first use, so later calls skip the costly serializer
    ''' construction.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Shape))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Serializes into memory, rewinds to position 0 so the reader sees every byte, then returns
    ''' the decoded text.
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
    ''' Clears both outputs first, so any failure returns False with obj Nothing and the cause in
    ''' exception.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Shape, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Shape.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Shape) As Boolean
        Dim exception As System.Exception = Nothing
        Return Shape.Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' A Nothing string fails in the StringReader constructor; malformed text or a root other than
    ''' Shape throws InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As Shape
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Return CType(Shape.Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Shape)
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Catches failures of the Overridable Save(fileName) and reports them as False with the
    ''' exception.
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
    ''' CreateText overwrites an existing file, and WriteLine adds a newline after the XML.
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

    ''' <summary>
    ''' A missing file or bad content leaves obj Nothing and returns False.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String, ByRef obj As Shape, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Shape.Load(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Load(ByVal fileName As String, ByRef obj As Shape) As Boolean
        Dim exception As System.Exception = Nothing
        Return Shape.Load(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Reads the whole file into a string before parsing; FileMode.Open throws if the file does not
    ''' exist.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String) As Shape
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New System.IO.StreamReader(file)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()
            Return Shape.Deserialize(xml)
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
