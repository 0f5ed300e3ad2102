' Converts one edge band record to and from XML with XmlSerializer. The two lists become nested
' elements, and every other property becomes an attribute of the root element. Serialize turns the
' object into a string, Save writes that string to a file, and Load reads a file back and passes
' the text to Deserialize. Each read and write path has a throwing form and Try-style overloads
' that return False and pass back the exception instead. All of these calls share one serializer,
' which is built on first use.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Namespace MaterialExportXml

<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.eficad.com//SWOODMat"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=true)>  _
Public Class EdgeBand
    
    ''' <summary>
    ''' Written as a Properties element with one child element per item; a Nothing list writes no
    ''' Properties element.
    ''' </summary>
    Private propertiesField As System.Collections.Generic.List(Of [Property])

    ''' <summary>
    ''' Each item is written inside a WidthConditionnedDatas element using the WidthConditionnedData
    ''' mapping; a Nothing list writes no such element.
    ''' </summary>
    Private widthConditionnedDatasField As System.Collections.Generic.List(Of WidthConditionnedData)
    
    Private nameField As String
    
    ''' <summary>
    ''' Value-type attributes like this one have no omission rule, so an unset ID is written as
    ''' ID="0", and a missing ID attribute reads back as 0.
    ''' </summary>
    Private idField As Long
    
    Private descriptionField As String
    
    Private pathField As String
    
    Private costField As Double
    
    Private referenceField As String
    
    Private thicknessField As Double
    
    ''' <summary>
    ''' Starts as the empty string so that, together with DefaultValue("") on Color, an object whose
    ''' color was never set writes no Color attribute, and reading XML without that attribute keeps
    ''' "" rather than Nothing.
    ''' </summary>
    Private colorField As String = ""
    
    Private imagePathField As String
    
    Private creationCorpsField As Integer
    
    Private stockOffsetField As Double
    
    Private widthMinField As Double
    
    Private widthMaxField As Double
    
    Private widthField As Double
    
    Private forceStockExclusionField As Boolean
    
    Private shapeIDField As Integer
    
    Private endShapeIDField As Integer
    
    Private useMitreCutField As Boolean
    
    Private textureHeightField As Double
    
    Private eBAdditionalShapeIDField As Integer
    
    Private eBAdditionalShape_UserCanChangeItField As Boolean
    
    Private eBAdditionalShape_NotAllowedEdgeBehaviorField As AdditionalShape_NotAllowedEdgeBehavior_e
    
    Public Property Properties() As System.Collections.Generic.List(Of [Property])
        Get
            Return Me.propertiesField
        End Get
        Set
            Me.propertiesField = value
        End Set
    End Property

    Public Property WidthConditionnedDatas() As System.Collections.Generic.List(Of WidthConditionnedData)
        Get
            Return Me.widthConditionnedDatasField
        End Get
        Set
            Me.widthConditionnedDatasField = value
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
    
    ''' <summary>
    ''' Double attributes are formatted through XmlConvert, so 0.4 is written as "0.4" whatever the
    ''' machine's culture, and a file written under one locale reads back the same under another.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Cost() As Double
        Get
            Return Me.costField
        End Get
        Set
            Me.costField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Reference() As String
        Get
            Return Me.referenceField
        End Get
        Set
            Me.referenceField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Thickness() As Double
        Get
            Return Me.thicknessField
        End Get
        Set
            Me.thicknessField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Because the declared default is "", a value of "" leaves the attribute out of the output.
    ''' Nothing also leaves it out, but then reads back as "" from the field initializer. Any other
    ''' value, for example "White", is written as Color="White".
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(),  _
     System.ComponentModel.DefaultValueAttribute("")>  _
    Public Property Color() As String
        Get
            Return Me.colorField
        End Get
        Set
            Me.colorField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property ImagePath() As String
        Get
            Return Me.imagePathField
        End Get
        Set
            Me.imagePathField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property CreationCorps() As Integer
        Get
            Return Me.creationCorpsField
        End Get
        Set
            Me.creationCorpsField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property StockOffset() As Double
        Get
            Return Me.stockOffsetField
        End Get
        Set
            Me.stockOffsetField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property WidthMin() As Double
        Get
            Return Me.widthMinField
        End Get
        Set
            Me.widthMinField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property WidthMax() As Double
        Get
            Return Me.widthMaxField
        End Get
        Set
            Me.widthMaxField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Width() As Double
        Get
            Return Me.widthField
        End Get
        Set
            Me.widthField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Booleans are written as "true" or "false". On reading, XmlConvert also accepts "1" and "0",
    ''' but any other text makes the whole deserialization fail.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property ForceStockExclusion() As Boolean
        Get
            Return Me.forceStockExclusionField
        End Get
        Set
            Me.forceStockExclusionField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property ShapeID() As Integer
        Get
            Return Me.shapeIDField
        End Get
        Set
            Me.shapeIDField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property EndShapeID() As Integer
        Get
            Return Me.endShapeIDField
        End Get
        Set
            Me.endShapeIDField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property UseMitreCut() As Boolean
        Get
            Return Me.useMitreCutField
        End Get
        Set
            Me.useMitreCutField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property TextureHeight() As Double
        Get
            Return Me.textureHeightField
        End Get
        Set
            Me.textureHeightField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property EBAdditionalShapeID() As Integer
        Get
            Return Me.eBAdditionalShapeIDField
        End Get
        Set
            Me.eBAdditionalShapeIDField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property EBAdditionalShape_UserCanChangeIt() As Boolean
        Get
            Return Me.eBAdditionalShape_UserCanChangeItField
        End Get
        Set
            Me.eBAdditionalShape_UserCanChangeItField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property EBAdditionalShape_NotAllowedEdgeBehavior() As AdditionalShape_NotAllowedEdgeBehavior_e
        Get
            Return Me.eBAdditionalShape_NotAllowedEdgeBehaviorField
        End Get
        Set
            Me.eBAdditionalShape_NotAllowedEdgeBehaviorField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Shared by every EdgeBand and built only once, because constructing an XmlSerializer for a
    ''' type is costly; it stays Nothing until the Serializer property first runs.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    ''' <summary>
    ''' Creates the serializer on first access and returns the same instance after that. A mapping
    ''' problem in any EdgeBand member shows up here, as an exception on the first serialize or
    ''' deserialize call.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(EdgeBand))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Overridable, and Save calls it, so an override also changes what Save writes to disk.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream()
            Serializer.Serialize(ms, Me)
            ' The serializer leaves the stream positioned after its last byte; rewinding to 0 is
            ' what lets ReadToEnd return the XML instead of an empty string.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            ' The reader decodes the serializer's UTF-8 bytes, so the returned string begins with
            ' an XML declaration naming utf-8.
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
    ''' Clears both ByRef outputs first, so on any failure obj stays Nothing and exception holds the
    ''' cause while the method returns False.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As EdgeBand, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = EdgeBand.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' Discards the exception, so the caller learns only whether obj was filled.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As EdgeBand) As Boolean
        Dim exception As System.Exception = Nothing
        Return EdgeBand.Deserialize(xml, obj, exception)
    End Function
    
    ''' <summary>
    ''' A Nothing string fails in the StringReader constructor. Malformed text, or a root element
    ''' that is not EdgeBand in this type's XML namespace, makes the serializer throw
    ''' InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As EdgeBand
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Return CType(EdgeBand.Serializer.Deserialize(System.Xml.XmlReader.Create(sr)),EdgeBand)
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Because this calls the Overridable Save(fileName), a subclass override of that Sub is what
    ''' runs here.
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
    
    Public Overridable Sub Save(ByVal fileName As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize
            ' CreateText creates the file or overwrites an existing one and writes UTF-8, which
            ' matches the declaration Serialize put into the text; a missing folder makes it
            ' throw.
            Dim info As System.IO.FileInfo = New System.IO.FileInfo(fileName)
            sw = info.CreateText
            ' WriteLine adds a line break after the XML, so the file is one newline longer than
            ' the Serialize result; Load still parses it because whitespace after the root element
            ' is allowed.
            sw.WriteLine(xml)
            sw.Close
        Finally
            If sw IsNot Nothing Then
                sw.Dispose()
            End If
        End Try
    End Sub
    
    ''' <summary>
    ''' A missing file, a read error or bad XML all end as False with obj Nothing and the cause in
    ''' exception.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String, ByRef obj As EdgeBand, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = EdgeBand.Load(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function Load(ByVal fileName As String, ByRef obj As EdgeBand) As Boolean
        Dim exception As System.Exception = Nothing
        Return EdgeBand.Load(fileName, obj, exception)
    End Function
    
    ''' <summary>
    ''' Opens the file read-only and fails if it does not exist, reads it all into a string, then
    ''' parses it with Deserialize, so file input and string input go through the same checks.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String) As EdgeBand
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New System.IO.StreamReader(file)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()
            Return EdgeBand.Deserialize(xml)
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
