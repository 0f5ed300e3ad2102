' Maps a material library to and from XML through XmlSerializer. MaterialsXML is the document
' root: it holds lists of materials, edge bands, shapes, boards and other shapes, plus a Version
' attribute. Material nests Layer and Property lists and keeps most of its data as attributes.
' Every class here repeats one set of helpers around a lazily built shared serializer for its own
' type. Save calls Serialize and writes the text to a file, while Load reads a whole file and
' passes the text to Deserialize. The Boolean overloads of Deserialize, Save and Load call these
' throwing versions and turn any exception into a False result plus the caught exception.
Namespace MaterialExportXml

''' <summary>
''' The outer element's name comes from XmlRoot, not from the class name, so Deserialize on this
''' class only accepts documents whose outer element is SWOODMat in the namespace given here. A
''' document rooted at Material or MaterialsXML makes it throw.
''' </summary>
<System.Serializable(),  _
    System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.eficad.com//SWOODMat"),  _
    System.Xml.Serialization.XmlRootAttribute("SWOODMat", [Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=true)>  _
Public Class MaterialsXML
    
    '''<remarks/>
    Public Property Materials() As System.Collections.Generic.List(Of Material)
        Get
            ' Each list property is written as a wrapper element named after the property, with
            ' one child element per item named after the item type. For example, two materials
            ' give a Materials element with two Material children. A list that is Nothing is left
            ' out of the output entirely.
            Return Me.materialsField
        End Get
        Set
            Me.materialsField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property EdgeBands() As System.Collections.Generic.List(Of EdgeBand)
        Get
            ' The property name is the element name in the file. Renaming EdgeBands or any sibling
            ' list property therefore changes the XML format, and files written earlier would no
            ' longer fill that list.
            Return Me.edgeBandsField
        End Get
        Set
            Me.edgeBandsField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property EdgeBandsShapes() As System.Collections.Generic.List(Of Shape)
        Get
            Return Me.edgeBandsShapesField
        End Get
        Set
            Me.edgeBandsShapesField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property EdgeBandsEndShapes() As System.Collections.Generic.List(Of EndShape)
        Get
            Return Me.edgeBandsEndShapesField
        End Get
        Set
            Me.edgeBandsEndShapesField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Boards() As System.Collections.Generic.List(Of Board)
        Get
            Return Me.boardsField
        End Get
        Set
            Me.boardsField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property EdgeBandsAdditionalShapes() As System.Collections.Generic.List(Of AdditionalShape)
        Get
            Return Me.edgeBandsAdditionalShapesField
        End Get
        Set
            Me.edgeBandsAdditionalShapesField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Version() As Integer
        Get
            ' Version is written as an attribute of the root element. Because an Integer cannot be
            ' Nothing, it is always written, as 0 when never set, and a file without the attribute
            ' reads back as 0.
            Return Me.versionField
        End Get
        Set
            Me.versionField = value
        End Set
    End Property
    
    '''<remarks/>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            ' Builds the serializer on first use and keeps it in the shared sSerializer field, so
            ' every later Serialize, Deserialize, Save or Load on this class reuses one instance.
            ' Constructing an XmlSerializer prepares its reading and writing code for the whole
            ' type graph, which is the costly step this avoids repeating.
            If (sSerializer Is Nothing) Then
                ' Rooted at MaterialsXML, this serializer also covers the nested Material,
                ' EdgeBand, Shape, EndShape, Board and AdditionalShape types reachable through the
                ' list properties.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(MaterialsXML))
            End If

            Return sSerializer
        End Get
    End Property
    
    '''<remarks/>
    Public Overridable Function Serialize() As String
        Dim reader As System.IO.StreamReader = Nothing
        Dim stream As System.IO.MemoryStream = Nothing
        Dim str As String = Nothing
        Try
            stream = New System.IO.MemoryStream()
            ' The serializer writes encoded bytes into the memory stream and leaves its position
            ' at the end of what it wrote.
            Serializer.Serialize(stream, Me)
            ' Rewinding is required here. Without it, the reader would start at the end of the
            ' written bytes and ReadToEnd would return an empty string.
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            ' StreamReader turns the bytes back into text, honouring a byte-order mark if one was
            ' written and using UTF-8 otherwise. The result is the XML declaration followed by the
            ' SWOODMat element.
            reader = New System.IO.StreamReader(stream)
            str = reader.ReadToEnd
        Finally
            ' Runs even when serialization throws, so both streams are released. The exception
            ' still reaches the caller and no string is returned.
            If (reader IsNot Nothing) Then
                reader.Dispose
            End If
            If (stream IsNot Nothing) Then
                stream.Dispose
            End If
        End Try
        Return str
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As MaterialsXML,  _
                ByRef exception As System.Exception) As Boolean
        ' Both ByRef outputs are cleared before the attempt. On failure obj is Nothing and
        ' exception holds the cause; on success exception is Nothing.
        exception = Nothing
        obj = Nothing
        Try
            ' Catches any failure of the throwing overload, for example an ArgumentNullException
            ' from StringReader when xml is Nothing, or the InvalidOperationException that
            ' XmlSerializer raises for malformed XML or a wrong root element.
            obj = MaterialsXML.Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As MaterialsXML) As Boolean
        Dim exception As System.Exception = Nothing
        ' The caught exception is discarded, so callers of this overload learn only whether
        ' parsing succeeded.
        Return Deserialize(xml, obj, exception)
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As MaterialsXML
        Dim reader As System.IO.StringReader = Nothing
        Dim obj As MaterialsXML = Nothing
        Try
            reader = New System.IO.StringReader(xml)
            ' Example: a SWOODMat element with Version="2" and an empty Materials child yields
            ' Version 2 and an empty Materials list. Every list whose wrapper element is absent
            ' stays Nothing, because the serializer only creates a list when it meets that
            ' element.
            obj = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)),MaterialsXML)
        Finally
            ' Only the StringReader is released here. A parse exception propagates after it is
            ' disposed.
            If (reader IsNot Nothing) Then
                reader.Dispose
            End If
        End Try
        Return obj
    End Function
    
    '''<remarks/>
    Public Overridable Overloads Function [Save](ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            ' Any error from writing, such as a missing directory or denied access, is returned
            ' through exception instead of being thrown.
            Save(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    '''<remarks/>
    Public Overridable Overloads Sub [Save](ByVal fileName As String)
        Dim writer As System.IO.StreamWriter = Nothing
        Try
            ' Serializing happens before the file is opened, so a serialization failure throws
            ' without creating or emptying the target file.
            Dim xmlString As String = Serialize
            Dim file As System.IO.FileInfo = New System.IO.FileInfo(fileName)
            ' CreateText creates the file or truncates an existing one and writes UTF-8 text. From
            ' this point on, a failure can leave a partial or empty file behind.
            writer = file.CreateText
            ' WriteLine adds a line break after the XML. Load reads it back with ReadToEnd, and
            ' the serializer ignores that trailing whitespace after the root element.
            writer.WriteLine(xmlString)
            writer.Close
        Finally
            ' Releases the file handle when an exception occurs between CreateText and Close.
            If (writer IsNot Nothing) Then
                writer.Dispose
            End If
        End Try
    End Sub
    
    '''<remarks/>
    Public Shared Overloads Function Load(ByVal fileName As String, ByRef obj As MaterialsXML,  _
                ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' On success obj receives the loaded object. Otherwise exception carries the error,
            ' for example FileNotFoundException for a missing path or InvalidOperationException
            ' for XML the serializer rejects.
            obj = MaterialsXML.Load(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Load(ByVal fileName As String, ByRef obj As MaterialsXML) As Boolean
        Dim exception As System.Exception = Nothing
        ' Drops the error detail and returns only the success flag.
        Return Load(fileName, obj, exception)
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Load(ByVal fileName As String) As MaterialsXML
        Dim stream As System.IO.FileStream = Nothing
        Dim reader As System.IO.StreamReader = Nothing
        Try
            ' FileMode.Open with read access never creates a file, so a missing path throws before
            ' any parsing starts.
            stream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            reader = New System.IO.StreamReader(stream)
            ' The whole file is read into memory, and both handles are closed before parsing. The
            ' file is therefore not held open while the XML is deserialized.
            Dim xml As String = reader.ReadToEnd
            reader.Close
            stream.Close
            Return MaterialsXML.Deserialize(xml)
        Finally
            ' Covers the case where opening or reading throws. Disposing a stream or reader that
            ' was already closed has no further effect.
            If (stream IsNot Nothing) Then
                stream.Dispose
            End If
            If (reader IsNot Nothing) Then
                reader.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' The list fields start as Nothing, not as empty lists. Code that reads Materials from a new
    ''' instance, or from a file without a Materials element, must check for Nothing before
    ''' iterating.
    ''' </summary>
    Private materialsField As System.Collections.Generic.List(Of Material)
    
    Private edgeBandsField As System.Collections.Generic.List(Of EdgeBand)
    
    Private edgeBandsShapesField As System.Collections.Generic.List(Of Shape)
    
    Private edgeBandsEndShapesField As System.Collections.Generic.List(Of EndShape)
    
    Private boardsField As System.Collections.Generic.List(Of Board)
    
    Private edgeBandsAdditionalShapesField As System.Collections.Generic.List(Of AdditionalShape)
    
    ''' <summary>
    ''' There is no initializer and no DefaultValue, so Version is emitted on every Serialize, even
    ''' when it is 0.
    ''' </summary>
    Private versionField As Integer
    
    ''' <summary>
    ''' Shared by all MaterialsXML instances and assigned once through the Serializer property. Each
    ''' class in this namespace keeps its own separate field of this name.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
End Class

'''<remarks/>
<System.Serializable(),  _
    System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.eficad.com//SWOODMat"),  _
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=true)>  _
Public Class Material
    Inherits System.Object
    
    '''<remarks/>
    Public Property Layers() As System.Collections.Generic.List(Of Layer)
        Get
            ' Layers and Properties are the only members of Material written as child elements.
            ' Every other member is an attribute on the Material element itself.
            Return Me.layersField
        End Get
        Set
            Me.layersField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Properties() As System.Collections.Generic.List(Of [Property])
        Get
            ' The brackets around Property only escape the language keyword; they play no part in
            ' the XML names.
            Return Me.propertiesField
        End Get
        Set
            Me.propertiesField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Name() As String
        Get
            ' String attributes such as Name are omitted from the output when Nothing, and they
            ' stay Nothing when the attribute is absent on reading.
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Path() As String
        Get
            Return Me.pathField
        End Get
        Set
            Me.pathField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Thickness() As Double
        Get
            ' Doubles are written in culture-invariant form. A thickness of 18.5 appears as "18.5"
            ' even on a machine whose decimal separator is a comma, and it is parsed back the same
            ' way.
            Return Me.thicknessField
        End Get
        Set
            Me.thicknessField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property FiberMaterial() As Integer
        Get
            ' Value-type attributes without a DefaultValue, like this Integer, are always written,
            ' so an unset value appears as 0 in the file.
            Return Me.fiberMaterialField
        End Get
        Set
            Me.fiberMaterialField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Cost() As Double
        Get
            Return Me.costField
        End Get
        Set
            Me.costField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Density() As Double
        Get
            Return Me.densityField
        End Get
        Set
            Me.densityField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute(),  _
        System.ComponentModel.DefaultValueAttribute("")>  _
    Public Property Color() As String
        Get
            ' The DefaultValue matches the field initializer. The serializer skips Color when it
            ' equals that default, and on reading an absent attribute leaves the initialized value
            ' in place, so the attribute and the initializer must change together. A Color of
            ' Nothing is also skipped and reads back as the initializer's value.
            Return Me.colorField
        End Get
        Set
            Me.colorField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute(),  _
        System.ComponentModel.DefaultValueAttribute(0R)>  _
    Public Property Transparency() As Double
        Get
            ' Example: with Transparency at 0, no attribute is written, and reading the file
            ' leaves the field at its initial 0.0. A value of 0.25 is written as
            ' Transparency="0.25".
            Return Me.transparencyField
        End Get
        Set
            Me.transparencyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Texture() As String
        Get
            Return Me.textureField
        End Get
        Set
            Me.textureField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property TextureDirection() As Integer
        Get
            Return Me.textureDirectionField
        End Get
        Set
            Me.textureDirectionField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property SawStock() As Integer
        Get
            Return Me.sawStockField
        End Get
        Set
            Me.sawStockField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property SawReference() As String
        Get
            Return Me.sawReferenceField
        End Get
        Set
            Me.sawReferenceField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property SawFiber() As Double
        Get
            Return Me.sawFiberField
        End Get
        Set
            Me.sawFiberField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property FiberSpeedFactor() As Double
        Get
            Return Me.fiberSpeedFactorField
        End Get
        Set
            Me.fiberSpeedFactorField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property FiberAngleCorrection() As Double
        Get
            Return Me.fiberAngleCorrectionField
        End Get
        Set
            Me.fiberAngleCorrectionField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property MaterialType() As MaterialType_e
        Get
            ' Enum attributes are written as the member's name, or as its XmlEnum name if one is
            ' declared. Reading a name the enum does not define makes Deserialize throw.
            Return Me.materialTypeField
        End Get
        Set
            Me.materialTypeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property MaterialCostingType() As CostingType_e
        Get
            ' Follows the same name-based enum rule as MaterialType, so renaming a CostingType_e
            ' member changes what is written and stops older files from loading.
            Return Me.materialCostingTypeField
        End Get
        Set
            Me.materialCostingTypeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property TopColor() As String
        Get
            Return Me.topColorField
        End Get
        Set
            Me.topColorField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property TopTexture() As String
        Get
            Return Me.topTextureField
        End Get
        Set
            Me.topTextureField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property TopTextureAngle() As Double
        Get
            Return Me.topTextureAngleField
        End Get
        Set
            Me.topTextureAngleField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property TopTextureImageDirection() As Integer
        Get
            Return Me.topTextureImageDirectionField
        End Get
        Set
            Me.topTextureImageDirectionField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property BottomColor() As String
        Get
            Return Me.bottomColorField
        End Get
        Set
            Me.bottomColorField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property BottomTexture() As String
        Get
            Return Me.bottomTextureField
        End Get
        Set
            Me.bottomTextureField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property BottomTextureAngle() As Double
        Get
            Return Me.bottomTextureAngleField
        End Get
        Set
            Me.bottomTextureAngleField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property BottomTextureImageDirection() As Integer
        Get
            Return Me.bottomTextureImageDirectionField
        End Get
        Set
            Me.bottomTextureImageDirectionField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property EndTexture() As String
        Get
            Return Me.endTextureField
        End Get
        Set
            Me.endTextureField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property SWMaterial() As String
        Get
            Return Me.sWMaterialField
        End Get
        Set
            Me.sWMaterialField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Image() As String
        Get
            Return Me.imageField
        End Get
        Set
            Me.imageField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property EdgeBandList() As System.Collections.Generic.List(Of String)
        Get
            ' A string list marked as an attribute is written as one attribute value with its
            ' entries joined by spaces, and on reading that value is split on whitespace. An entry
            ' that itself contains a space therefore comes back as several entries.
            Return Me.edgeBandListField
        End Get
        Set
            Me.edgeBandListField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property LaminateImpactOnPanelThickness() As Integer
        Get
            Return Me.laminateImpactOnPanelThicknessField
        End Get
        Set
            Me.laminateImpactOnPanelThicknessField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property AllowThicknessCalibration() As Boolean
        Get
            ' Booleans are written as "true" or "false"; on reading, "1" and "0" are accepted as
            ' well.
            Return Me.allowThicknessCalibrationField
        End Get
        Set
            Me.allowThicknessCalibrationField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property MinThicknessCalibration() As Double
        Get
            Return Me.minThicknessCalibrationField
        End Get
        Set
            Me.minThicknessCalibrationField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property MachiningCostFactor() As Double
        Get
            Return Me.machiningCostFactorField
        End Get
        Set
            Me.machiningCostFactorField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property SWTextureHeight() As Double
        Get
            Return Me.sWTextureHeightField
        End Get
        Set
            Me.sWTextureHeightField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property TopTextureHeight() As Double
        Get
            Return Me.topTextureHeightField
        End Get
        Set
            Me.topTextureHeightField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property BottomTextureHeight() As Double
        Get
            Return Me.bottomTextureHeightField
        End Get
        Set
            Me.bottomTextureHeightField = value
        End Set
    End Property
    
    '''<remarks/>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' This serializer is rooted at Material, so Material.Serialize produces a
                ' standalone document whose outer element is Material, not SWOODMat. Such text
                ' cannot be read by MaterialsXML.Deserialize, and a SWOODMat document cannot be
                ' read here.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Material))
            End If

            Return sSerializer
        End Get
    End Property
    
    '''<remarks/>
    Public Overridable Function Serialize() As String
        Dim reader As System.IO.StreamReader = Nothing
        Dim stream As System.IO.MemoryStream = Nothing
        Dim str As String = Nothing
        Try
            stream = New System.IO.MemoryStream()
            Serializer.Serialize(stream, Me)
            ' Moves the position back to zero after writing. Without this step the reader sees no
            ' bytes and Serialize returns an empty string.
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            reader = New System.IO.StreamReader(stream)
            str = reader.ReadToEnd
        Finally
            If (reader IsNot Nothing) Then
                reader.Dispose
            End If
            If (stream IsNot Nothing) Then
                stream.Dispose
            End If
        End Try
        Return str
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Material,  _
                ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' Accepts only text whose root is a Material element in the namespace from this
            ' class's XmlRoot. Any other root is caught and reported as a False result.
            obj = Material.Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Material) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As Material
        Dim reader As System.IO.StringReader = Nothing
        Dim obj As Material = Nothing
        Try
            reader = New System.IO.StringReader(xml)
            ' Attributes that the class does not declare are ignored rather than rejected, so
            ' extra data in the input is silently dropped and will not be written by a later Save.
            obj = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)),Material)
        Finally
            If (reader IsNot Nothing) Then
                reader.Dispose
            End If
        End Try
        Return obj
    End Function
    
    '''<remarks/>
    Public Overridable Overloads Function [Save](ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            Save(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    '''<remarks/>
    Public Overridable Overloads Sub [Save](ByVal fileName As String)
        Dim writer As System.IO.StreamWriter = Nothing
        Try
            ' Serialize runs first, so a failure there leaves any existing file at fileName
            ' unchanged.
            Dim xmlString As String = Serialize
            Dim file As System.IO.FileInfo = New System.IO.FileInfo(fileName)
            writer = file.CreateText
            writer.WriteLine(xmlString)
            writer.Close
        Finally
            If (writer IsNot Nothing) Then
                writer.Dispose
            End If
        End Try
    End Sub
    
    '''<remarks/>
    Public Shared Overloads Function Load(ByVal fileName As String, ByRef obj As Material, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' Goes through the throwing Load, so a missing file, an unreadable file and invalid
            ' XML all end up in exception, with obj left Nothing.
            obj = Material.Load(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Load(ByVal fileName As String, ByRef obj As Material) As Boolean
        Dim exception As System.Exception = Nothing
        Return Load(fileName, obj, exception)
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Load(ByVal fileName As String) As Material
        Dim stream As System.IO.FileStream = Nothing
        Dim reader As System.IO.StreamReader = Nothing
        Try
            stream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            reader = New System.IO.StreamReader(stream)
            Dim xml As String = reader.ReadToEnd
            reader.Close
            stream.Close
            ' Parsing starts only after the file handles are closed. A malformed file therefore
            ' throws from Deserialize without keeping the file locked.
            Return Material.Deserialize(xml)
        Finally
            If (stream IsNot Nothing) Then
                stream.Dispose
            End If
            If (reader IsNot Nothing) Then
                reader.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' None of the reference fields is initialized, so Layers, Properties, EdgeBandList and most of
    ''' the strings are Nothing on a new Material until assigned or read from XML.
    ''' </summary>
    Private layersField As System.Collections.Generic.List(Of Layer)
    
    Private propertiesField As System.Collections.Generic.List(Of [Property])
    
    Private nameField As String
    
    Private descriptionField As String
    
    Private pathField As String
    
    Private thicknessField As Double
    
    Private fiberMaterialField As Integer
    
    Private costField As Double
    
    Private densityField As Double
    
    Private colorField As String = ""
    
    Private transparencyField As Double = 0.0R
    
    Private textureField As String
    
    Private textureDirectionField As Integer
    
    Private sawStockField As Integer
    
    Private sawReferenceField As String
    
    Private sawFiberField As Double
    
    Private fiberSpeedFactorField As Double
    
    Private fiberAngleCorrectionField As Double
    
    Private materialTypeField As MaterialType_e
    
    Private materialCostingTypeField As CostingType_e
    
    Private topColorField As String
    
    Private topTextureField As String
    
    Private topTextureAngleField As Double
    
    Private topTextureImageDirectionField As Integer
    
    Private bottomColorField As String
    
    Private bottomTextureField As String
    
    Private bottomTextureAngleField As Double
    
    Private bottomTextureImageDirectionField As Integer
    
    Private endTextureField As String
    
    Private sWMaterialField As String
    
    Private imageField As String
    
    ''' <summary>
    ''' Left as Nothing, the list produces no EdgeBandList attribute at all. An empty list can
    ''' produce an empty attribute value, which reads back as an empty list.
    ''' </summary>
    Private edgeBandListField As System.Collections.Generic.List(Of String)
    
    Private laminateImpactOnPanelThicknessField As Integer
    
    Private allowThicknessCalibrationField As Boolean
    
    Private minThicknessCalibrationField As Double
    
    Private machiningCostFactorField As Double
    
    Private sWTextureHeightField As Double
    
    Private topTextureHeightField As Double
    
    Private bottomTextureHeightField As Double
    
    ''' <summary>
    ''' Holds the serializer for Material alone, separate from the ones used by MaterialsXML and
    ''' Layer.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
End Class

'''<remarks/>
<System.Serializable(),  _
    System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.eficad.com//SWOODMat"),  _
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=true)>  _
Public Class Layer
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property MaterialName() As String
        Get
            ' Every member of Layer is an attribute, so a Layer is written as a single element
            ' with no children.
            Return Me.materialNameField
        End Get
        Set
            Me.materialNameField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property GrainDirectionFromMain() As Double
        Get
            Return Me.grainDirectionFromMainField
        End Get
        Set
            Me.grainDirectionFromMainField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property StockOffset() As Double
        Get
            Return Me.stockOffsetField
        End Get
        Set
            Me.stockOffsetField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property LayerType() As LayerType_e
        Get
            ' Uses the same name-based enum mapping as Material.MaterialType, so a layer type name
            ' the enum lacks makes the whole enclosing document fail to load.
            Return Me.layerTypeField
        End Get
        Set
            Me.layerTypeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property FrameWidth() As Double
        Get
            Return Me.frameWidthField
        End Get
        Set
            Me.frameWidthField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property FrameMinLength() As Double
        Get
            Return Me.frameMinLengthField
        End Get
        Set
            Me.frameMinLengthField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property LayerName() As String
        Get
            Return Me.layerNameField
        End Get
        Set
            Me.layerNameField = value
        End Set
    End Property
    
    '''<remarks/>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' Rooted at Layer, so a serialized Layer stands alone with Layer as its outer
                ' element and cannot be read by the Material or MaterialsXML serializers.
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Layer))
            End If

            Return sSerializer
        End Get
    End Property
    
    '''<remarks/>
    Public Overridable Function Serialize() As String
        Dim reader As System.IO.StreamReader = Nothing
        Dim stream As System.IO.MemoryStream = Nothing
        Dim str As String = Nothing
        Try
            stream = New System.IO.MemoryStream()
            Serializer.Serialize(stream, Me)
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            reader = New System.IO.StreamReader(stream)
            str = reader.ReadToEnd
        Finally
            If (reader IsNot Nothing) Then
                reader.Dispose
            End If
            If (stream IsNot Nothing) Then
                stream.Dispose
            End If
        End Try
        Return str
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Layer,  _
                ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Layer.Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As Layer) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As Layer
        Dim reader As System.IO.StringReader = Nothing
        Dim obj As Layer = Nothing
        Try
            reader = New System.IO.StringReader(xml)
            ' When a layer lives inside a Material document, this method is not involved. The
            ' enclosing type's serializer reads the Layer elements directly.
            obj = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)),Layer)
        Finally
            If (reader IsNot Nothing) Then
                reader.Dispose
            End If
        End Try
        Return obj
    End Function
    
    '''<remarks/>
    Public Overridable Overloads Function [Save](ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            Save(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    '''<remarks/>
    Public Overridable Overloads Sub [Save](ByVal fileName As String)
        Dim writer As System.IO.StreamWriter = Nothing
        Try
            ' The whole document is built in memory as a string before the file is touched.
            Dim xmlString As String = Serialize
            Dim file As System.IO.FileInfo = New System.IO.FileInfo(fileName)
            writer = file.CreateText
            writer.WriteLine(xmlString)
            writer.Close
        Finally
            If (writer IsNot Nothing) Then
                writer.Dispose
            End If
        End Try
    End Sub
    
    '''<remarks/>
    Public Shared Overloads Function Load(ByVal fileName As String, ByRef obj As Layer,  _
                ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' Any exception from opening, reading or parsing the file becomes a False result with
            ' that exception in the ByRef argument.
            obj = Layer.Load(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Load(ByVal fileName As String, ByRef obj As Layer) As Boolean
        Dim exception As System.Exception = Nothing
        Return Load(fileName, obj, exception)
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Load(ByVal fileName As String) As Layer
        Dim stream As System.IO.FileStream = Nothing
        Dim reader As System.IO.StreamReader = Nothing
        Try
            ' Opening with FileMode.Open fails fast on a missing path, before any reader is
            ' created.
            stream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            reader = New System.IO.StreamReader(stream)
            Dim xml As String = reader.ReadToEnd
            reader.Close
            stream.Close
            Return Layer.Deserialize(xml)
        Finally
            If (stream IsNot Nothing) Then
                stream.Dispose
            End If
            If (reader IsNot Nothing) Then
                reader.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Numeric fields start at 0 and strings at Nothing, and nothing is initialized. An absent
    ''' attribute therefore leaves those defaults in place when a layer is read.
    ''' </summary>
    Private materialNameField As String
    
    Private grainDirectionFromMainField As Double
    
    Private stockOffsetField As Double
    
    Private layerTypeField As LayerType_e
    
    Private frameWidthField As Double
    
    Private frameMinLengthField As Double
    
    Private layerNameField As String
    
    ''' <summary>
    ''' Separate from the Material and MaterialsXML serializer fields, so each type builds its own
    ''' serializer on first use.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
End Class

'''<remarks/>
<System.Serializable(),  _
    System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.eficad.com//SWOODMat"),  _
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=true)>  _
Public Class ProfilDataElement
    
    '''<remarks/>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            ' ProfilDataElement declares no data members, so its serializer reads and writes only
            ' an empty element. Any attributes or children in the input are ignored during
            ' deserialization.
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ProfilDataElement))
            End If

            Return sSerializer
        End Get
    End Property
    
    '''<remarks/>
    Public Overridable Function Serialize() As String
        Dim reader As System.IO.StreamReader = Nothing
        Dim stream As System.IO.MemoryStream = Nothing
        Dim str As String = Nothing
        Try
            stream = New System.IO.MemoryStream()
            ' The output is an XML declaration followed by an empty ProfilDataElement element that
            ' carries only namespace declarations.
            Serializer.Serialize(stream, Me)
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            reader = New System.IO.StreamReader(stream)
            str = reader.ReadToEnd
        Finally
            If (reader IsNot Nothing) Then
                reader.Dispose
            End If
            If (stream IsNot Nothing) Then
                stream.Dispose
            End If
        End Try
        Return str
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As ProfilDataElement,  _
                ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' Fails only when the text is not well-formed XML or its root is not a
            ' ProfilDataElement element in the class's namespace.
            obj = ProfilDataElement.Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Deserialize(ByVal xml As String, ByRef obj As ProfilDataElement) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Deserialize(ByVal xml As String) As ProfilDataElement
        Dim reader As System.IO.StringReader = Nothing
        Dim obj As ProfilDataElement = Nothing
        Try
            reader = New System.IO.StringReader(xml)
            ' Succeeds for any well-formed document whose root matches. The result is a fresh
            ' instance with no state to inspect.
            obj = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)),ProfilDataElement)
        Finally
            If (reader IsNot Nothing) Then
                reader.Dispose
            End If
        End Try
        Return obj
    End Function
    
    '''<remarks/>
    Public Overridable Overloads Function [Save](ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            Save(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    '''<remarks/>
    Public Overridable Overloads Sub [Save](ByVal fileName As String)
        Dim writer As System.IO.StreamWriter = Nothing
        Try
            Dim xmlString As String = Serialize
            Dim file As System.IO.FileInfo = New System.IO.FileInfo(fileName)
            ' Overwrites any existing file at fileName with the empty element produced by
            ' Serialize.
            writer = file.CreateText
            writer.WriteLine(xmlString)
            writer.Close
        Finally
            If (writer IsNot Nothing) Then
                writer.Dispose
            End If
        End Try
    End Sub
    
    '''<remarks/>
    Public Shared Overloads Function Load(ByVal fileName As String, ByRef obj As ProfilDataElement,  _
                ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = ProfilDataElement.Load(fileName)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Load(ByVal fileName As String, ByRef obj As ProfilDataElement) As Boolean
        Dim exception As System.Exception = Nothing
        Return Load(fileName, obj, exception)
    End Function
    
    '''<remarks/>
    Public Shared Overloads Function Load(ByVal fileName As String) As ProfilDataElement
        Dim stream As System.IO.FileStream = Nothing
        Dim reader As System.IO.StreamReader = Nothing
        Try
            ' Reads the file in full and closes it before delegating to Deserialize, in the same
            ' order as the other Load methods.
            stream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            reader = New System.IO.StreamReader(stream)
            Dim xml As String = reader.ReadToEnd
            reader.Close
            stream.Close
            Return ProfilDataElement.Deserialize(xml)
        Finally
            If (stream IsNot Nothing) Then
                stream.Dispose
            End If
            If (reader IsNot Nothing) Then
                reader.Dispose
            End If
        End Try
    End Function
    
    ''' <summary>
    ''' Built on first use by the Serializer property and then kept for every later call on this
    ''' class.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
End Class

End Namespace
