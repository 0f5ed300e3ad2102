' Maps an XML import document for parts to objects and back with XmlSerializer. Three plain data
' classes nest inside each other: PPSImport holds a Version attribute and a list of parts. Each
' PPSImportPart holds text fields and a WorkingPlan list of steps, and each
' PPSImportPartWorkingStep holds text fields and a Resources list. Every class repeats the same
' helpers: a lazily built shared serializer, Serialize to a string, Deserialize from a string,
' Save to a file and Load from a file. Load reads the whole file into a string and hands it to
' Deserialize, so files and strings share one parsing path. Overloads without an encoding use
' UTF-8, and the Boolean overloads report failure through a False result and an out exception
' instead of throwing.
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.ComponentModel
Namespace TruTopsFab

    ''' <summary>
    ''' Root type of the document. XmlRoot with an empty namespace makes the top element an
    ''' unqualified &lt;PPSImport&gt;. The expected shape is &lt;PPSImport
    ''' Version="..."&gt;&lt;Parts&gt;&lt;Part PartNo="..."&gt;...&lt;WorkingPlan&gt;&lt;WorkingStep
    ''' OperationNo="..."&gt;...&lt;Resources&gt;&lt;Resource&gt;...&lt;/Resource&gt;&lt;/Resources&gt;&lt;/WorkingStep&gt;&lt;/WorkingPlan&gt;&lt;/Part&gt;&lt;/Parts&gt;&lt;/PPSImport&gt;.
    ''' AnonymousType keeps the nested class names out of the XML, so only the element names set by
    ''' the attributes below appear.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true),  _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="", IsNullable:=false),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PPSImport
        
        ''' <summary>
        ''' Filled by the constructor, so a new or deserialized instance starts with an empty list
        ''' rather than Nothing; only an explicit assignment through the Parts setter can make it
        ''' Nothing.
        ''' </summary>
        Private partsField As System.Collections.Generic.List(Of PPSImportPart)
        
        ''' <summary>
        ''' Kept as raw text; while it is Nothing the Version attribute is simply not written.
        ''' </summary>
        Private versionField As String
        
        ''' <summary>
        ''' Serialized as a &lt;Parts&gt; wrapper element with one &lt;Part&gt; child per list
        ''' entry, e.g. two parts give &lt;Parts&gt;&lt;Part .../&gt;&lt;Part
        ''' .../&gt;&lt;/Parts&gt;. With IsNullable false, a Nothing entry is not written as an
        ''' xsi:nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Part", IsNullable:=false)>  _
        Public Property Parts() As System.Collections.Generic.List(Of PPSImportPart)
            Get
                Return Me.partsField
            End Get
            Set
                Me.partsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written as an attribute on the root element, e.g. &lt;PPSImport Version="2"&gt;, rather
        ''' than as a child element; the text is not checked or parsed.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer creates instances through this parameterless constructor, so a document
        ''' without a &lt;Parts&gt; element still yields an empty Parts list that callers can loop
        ''' over without a Nothing check.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.partsField = New System.Collections.Generic.List(Of PPSImportPart)
        End Sub
        
        ''' <summary>
        ''' Building an XmlSerializer for a type is costly because it generates the reader and
        ''' writer code, so one instance is created on first use and reused by every later call.
        ''' There is no locking: two threads making the first call at the same moment may each build
        ''' one, and whichever assignment runs last is kept.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(PPSImport))
                End If
                Return sSerializer
            End Get
        End Property
        ''' <summary>
        ''' Shared by all PPSImport instances; each class in this file keeps its own separate cache
        ''' field for its own type.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        
        ''' <summary>
        ''' Writes the XML into a memory buffer in the chosen encoding and then decodes that buffer
        ''' back into a .NET string. The default XmlWriterSettings add an XML declaration and no
        ''' indentation, so the result is a single line such as &lt;?xml version="1.0"
        ''' encoding="utf-8"?&gt;&lt;PPSImport ...&gt;.
        ''' </summary>
        Public Overridable Function Serialize(ByVal encoding As Encoding) As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ms = New MemoryStream()
                Dim settings As XmlWriterSettings = New XmlWriterSettings()
                ' This setting both selects the byte encoding and sets the encoding name written
                ' into the XML declaration.
                settings.Encoding = encoding
                Dim writer As XmlWriter = XmlWriter.Create(ms, settings)
                ' Each property without an XmlAttribute becomes a child element named after the
                ' property, and string properties that are Nothing are left out.
                Serializer.Serialize(writer, Me)
                ' The writer leaves the stream position at the end. Without this rewind, ReadToEnd
                ' would start there and return an empty string.
                ms.Seek(0, SeekOrigin.Begin)
                ' This StreamReader detects a byte order mark. Bytes without a mark are read in
                ' the given encoding.
                sr = New StreamReader(ms, encoding)
                Return sr.ReadToEnd()
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
                If (Not (ms) Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
        End Function
        
        ''' <summary>
        ''' Same as the overload above with UTF-8, so the declaration reads encoding="utf-8".
        ''' </summary>
        Public Overridable Function Serialize() As String
            Return Me.Serialize(Encoding.UTF8)
        End Function
        
        ''' <summary>
        ''' Clears both out parameters first, so on failure the caller sees obj = Nothing together
        ''' with the caught exception. Malformed XML, a wrong root element or a Nothing string all
        ''' end here as a False result.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As PPSImport, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = PPSImport.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        
        ''' <summary>
        ''' For callers that only need success or failure; the exception is collected and then
        ''' dropped.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As PPSImport) As Boolean
            Dim exception As System.Exception = Nothing
            Return PPSImport.Deserialize(xml, obj, exception)
        End Function
        
        ''' <summary>
        ''' Throws on any problem instead of reporting it. Because the input is already a decoded
        ''' string, the encoding named in its XML declaration does not change how it is read, so
        ''' text made by Serialize with any encoding can be passed straight back.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As PPSImport
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                ' The serializer only accepts a document whose root is an unqualified <PPSImport>
                ' element; any other root makes it throw InvalidOperationException before the cast
                ' is reached.
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)),PPSImport)
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function
        
        ''' <summary>
        ''' Error-reporting wrapper around the throwing Save; any exception, e.g. a missing folder
        ''' or denied access, becomes a False result with the exception returned in the out
        ''' parameter.
        ''' </summary>
        Public Overridable Function Save(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                ' A failure inside this call can still leave a truncated file behind if the writer
                ' was already open when it failed.
                Save(fileName, encoding)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        
        ''' <summary>
        ''' Uses UTF-8 and keeps the error-reporting behaviour of the overload above.
        ''' </summary>
        Public Overridable Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            Return Save(fileName, Encoding.UTF8, exception)
        End Function
        
        ''' <summary>
        ''' Throwing variant that writes UTF-8.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String)
            Save(fileName, Encoding.UTF8)
        End Sub
        
        ''' <summary>
        ''' Builds the whole XML text before the file is touched. A serialization error therefore
        ''' throws before the existing file is opened and truncated.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As Encoding)
            Dim sr As StreamWriter = Nothing
            Try
                Dim xml As String = Serialize(encoding)
                ' Append is False, so an existing file is overwritten. The writer emits the
                ' encoding's preamble first, e.g. the UTF-8 byte order mark, and Serialize already
                ' stripped its own mark, so the file carries it only once.
                sr = New StreamWriter(fileName, false, encoding)
                ' WriteLine adds a line break after the root element. Load accepts this trailing
                ' whitespace.
                sr.WriteLine(xml)
                sr.Close()
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Sub
        
        ''' <summary>
        ''' Error-reporting wrapper over the throwing Load. It clears both out parameters first, so
        ''' a missing file or bad XML leaves obj as Nothing and hands back the exception.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As PPSImport, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = PPSImport.Load(fileName, encoding)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        
        ''' <summary>
        ''' Same as above with UTF-8 as the fallback encoding.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByRef obj As PPSImport, ByRef exception As System.Exception) As Boolean
            Return Load(fileName, Encoding.UTF8, obj, exception)
        End Function
        
        ''' <summary>
        ''' Success-or-failure check only; the exception is dropped.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByRef obj As PPSImport) As Boolean
            Dim exception As System.Exception = Nothing
            Return PPSImport.Load(fileName, obj, exception)
        End Function
        
        ''' <summary>
        ''' Throwing variant that reads with UTF-8 unless the file starts with a byte order mark.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String) As PPSImport
            Return Load(fileName, Encoding.UTF8)
        End Function
        
        ''' <summary>
        ''' Reads the entire file as text and then parses it through Deserialize, so files and
        ''' strings follow the same rules for the root element and content.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As Encoding) As PPSImport
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' FileMode.Open throws FileNotFoundException when the file does not exist; it
                ' never creates one. The file is opened for reading only.
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                ' A byte order mark at the start of the file overrides the passed encoding, so a
                ' UTF-8 file written by Save reads correctly even if another encoding is passed
                ' here.
                sr = New StreamReader(fs, encoding)
                Dim xml As String = sr.ReadToEnd()
                ' The reader and stream are closed before parsing, so the file handle is released
                ' even while the XML is being processed or if parsing throws.
                sr.Close()
                fs.Close()
                Return Deserialize(xml)
            Finally
                ' Covers the paths where opening or reading fails; on the normal path both objects
                ' were already closed above, and disposing them again has no effect.
                If (Not (fs) Is Nothing) Then
                    fs.Dispose()
                End If
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function
    End Class
    
    ''' <summary>
    ''' One part of the import. There is no XmlRoot here: inside PPSImport each entry is written as
    ''' &lt;Part&gt; because of the XmlArrayItem on Parts. When serialized or loaded on its own, the
    ''' root element is named from the type instead, so a bare &lt;Part&gt; element is not accepted
    ''' by this class's Deserialize.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PPSImportPart
        
        ''' <summary>
        ''' Every scalar field is a string, so values are carried as the exact text found in the
        ''' XML. A thickness of "2,5" and one of "2.5" are both kept as given; no number, date or
        ''' Boolean parsing happens in this class. Fields absent from the XML stay Nothing.
        ''' </summary>
        Private keyField As String
        
        Private partNoExtField As String
        
        Private descriptionField As String
        
        Private noteField As String
        
        Private note2Field As String
        
        Private drawingNoField As String
        
        Private statusField As String
        
        Private cADFilenameField As String
        
        ''' <summary>
        ''' Holds text, not a Boolean, so whatever spelling the XML uses is kept unchanged and not
        ''' checked here.
        ''' </summary>
        Private isAutoRemoveableField As String
        
        Private itemGroupField As String
        
        Private categoryField As String
        
        Private basicMaterialField As String
        
        Private basicMaterialAbbreviationField As String
        
        Private specificWeightField As String
        
        Private unitOfSpecificWeightField As String
        
        Private materialField As String
        
        Private materialDescriptionField As String
        
        Private materialThicknessField As String
        
        Private unitOfMaterialThicknessField As String
        
        Private correctionFactorSpecificWeightField As String
        
        Private materialSurfaceField As String
        
        Private materialFilmField As String
        
        Private materialCoatingField As String
        
        Private widthField As String
        
        Private unitOfDimensionField As String
        
        Private weightPerUnitField As String
        
        Private stockUnitField As String
        
        Private minimumUnclaimedQuantityField As String
        
        Private maximumUnclaimedQuantityField As String
        
        Private maxStorageLifetimeField As String
        
        Private quantificationViaWeighingField As String
        
        Private stackingTypeField As String
        
        Private areaField As String
        
        Private customerNoField As String
        
        Private customerNameField As String
        
        Private procurementTypeField As String
        
        Private repetitivePartField As String
        
        Private recoveryTimeField As String
        
        Private minimumOrderQuantityField As String
        
        Private incomingGoodsInspectionField As String
        
        Private inspectionInstructionField As String
        
        Private obligatorBatchField As String
        
        Private automaticPurchaseOrderProposalField As String
        
        Private supplierNoField As String
        
        Private supplierNameField As String
        
        Private ssdAccelerationField As String
        
        Private favoriteBendToolListField As String
        
        Private bendAllowanceTypeField As String
        
        Private kFactorField As String
        
        ''' <summary>
        ''' Created by the constructor, so a part read from XML without a &lt;WorkingPlan&gt;
        ''' element still has an empty list.
        ''' </summary>
        Private workingPlanField As System.Collections.Generic.List(Of PPSImportPartWorkingStep)
        
        ''' <summary>
        ''' The only member of a part stored as an XML attribute on the &lt;Part&gt; element; all
        ''' others are child elements.
        ''' </summary>
        Private partNoField As String
        
        ''' <summary>
        ''' Maps to a child element &lt;Key&gt;. Like every string property here, it is left out of
        ''' the output when Nothing.
        ''' </summary>
        Public Property Key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = value
            End Set
        End Property
        
        Public Property PartNoExt() As String
            Get
                Return Me.partNoExtField
            End Get
            Set
                Me.partNoExtField = value
            End Set
        End Property
        
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        Public Property Note() As String
            Get
                Return Me.noteField
            End Get
            Set
                Me.noteField = value
            End Set
        End Property
        
        Public Property Note2() As String
            Get
                Return Me.note2Field
            End Get
            Set
                Me.note2Field = value
            End Set
        End Property
        
        Public Property DrawingNo() As String
            Get
                Return Me.drawingNoField
            End Get
            Set
                Me.drawingNoField = value
            End Set
        End Property
        
        Public Property Status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        Public Property CADFilename() As String
            Get
                Return Me.cADFilenameField
            End Get
            Set
                Me.cADFilenameField = value
            End Set
        End Property
        
        Public Property IsAutoRemoveable() As String
            Get
                Return Me.isAutoRemoveableField
            End Get
            Set
                Me.isAutoRemoveableField = value
            End Set
        End Property
        
        Public Property ItemGroup() As String
            Get
                Return Me.itemGroupField
            End Get
            Set
                Me.itemGroupField = value
            End Set
        End Property
        
        Public Property Category() As String
            Get
                Return Me.categoryField
            End Get
            Set
                Me.categoryField = value
            End Set
        End Property
        
        Public Property BasicMaterial() As String
            Get
                Return Me.basicMaterialField
            End Get
            Set
                Me.basicMaterialField = value
            End Set
        End Property
        
        Public Property BasicMaterialAbbreviation() As String
            Get
                Return Me.basicMaterialAbbreviationField
            End Get
            Set
                Me.basicMaterialAbbreviationField = value
            End Set
        End Property
        
        Public Property SpecificWeight() As String
            Get
                Return Me.specificWeightField
            End Get
            Set
                Me.specificWeightField = value
            End Set
        End Property
        
        Public Property UnitOfSpecificWeight() As String
            Get
                Return Me.unitOfSpecificWeightField
            End Get
            Set
                Me.unitOfSpecificWeightField = value
            End Set
        End Property
        
        Public Property Material() As String
            Get
                Return Me.materialField
            End Get
            Set
                Me.materialField = value
            End Set
        End Property
        
        Public Property MaterialDescription() As String
            Get
                Return Me.materialDescriptionField
            End Get
            Set
                Me.materialDescriptionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Stored as text and not validated here. Code doing arithmetic with it has to parse it
        ''' itself and choose the number format.
        ''' </summary>
        Public Property MaterialThickness() As String
            Get
                Return Me.materialThicknessField
            End Get
            Set
                Me.materialThicknessField = value
            End Set
        End Property
        
        Public Property UnitOfMaterialThickness() As String
            Get
                Return Me.unitOfMaterialThicknessField
            End Get
            Set
                Me.unitOfMaterialThicknessField = value
            End Set
        End Property
        
        Public Property CorrectionFactorSpecificWeight() As String
            Get
                Return Me.correctionFactorSpecificWeightField
            End Get
            Set
                Me.correctionFactorSpecificWeightField = value
            End Set
        End Property
        
        Public Property MaterialSurface() As String
            Get
                Return Me.materialSurfaceField
            End Get
            Set
                Me.materialSurfaceField = value
            End Set
        End Property
        
        Public Property MaterialFilm() As String
            Get
                Return Me.materialFilmField
            End Get
            Set
                Me.materialFilmField = value
            End Set
        End Property
        
        Public Property MaterialCoating() As String
            Get
                Return Me.materialCoatingField
            End Get
            Set
                Me.materialCoatingField = value
            End Set
        End Property
        
        Public Property Width() As String
            Get
                Return Me.widthField
            End Get
            Set
                Me.widthField = value
            End Set
        End Property
        
        Public Property UnitOfDimension() As String
            Get
                Return Me.unitOfDimensionField
            End Get
            Set
                Me.unitOfDimensionField = value
            End Set
        End Property
        
        Public Property WeightPerUnit() As String
            Get
                Return Me.weightPerUnitField
            End Get
            Set
                Me.weightPerUnitField = value
            End Set
        End Property
        
        Public Property StockUnit() As String
            Get
                Return Me.stockUnitField
            End Get
            Set
                Me.stockUnitField = value
            End Set
        End Property
        
        Public Property MinimumUnclaimedQuantity() As String
            Get
                Return Me.minimumUnclaimedQuantityField
            End Get
            Set
                Me.minimumUnclaimedQuantityField = value
            End Set
        End Property
        
        Public Property MaximumUnclaimedQuantity() As String
            Get
                Return Me.maximumUnclaimedQuantityField
            End Get
            Set
                Me.maximumUnclaimedQuantityField = value
            End Set
        End Property
        
        Public Property MaxStorageLifetime() As String
            Get
                Return Me.maxStorageLifetimeField
            End Get
            Set
                Me.maxStorageLifetimeField = value
            End Set
        End Property
        
        Public Property QuantificationViaWeighing() As String
            Get
                Return Me.quantificationViaWeighingField
            End Get
            Set
                Me.quantificationViaWeighingField = value
            End Set
        End Property
        
        Public Property StackingType() As String
            Get
                Return Me.stackingTypeField
            End Get
            Set
                Me.stackingTypeField = value
            End Set
        End Property
        
        Public Property Area() As String
            Get
                Return Me.areaField
            End Get
            Set
                Me.areaField = value
            End Set
        End Property
        
        Public Property CustomerNo() As String
            Get
                Return Me.customerNoField
            End Get
            Set
                Me.customerNoField = value
            End Set
        End Property
        
        Public Property CustomerName() As String
            Get
                Return Me.customerNameField
            End Get
            Set
                Me.customerNameField = value
            End Set
        End Property
        
        Public Property ProcurementType() As String
            Get
                Return Me.procurementTypeField
            End Get
            Set
                Me.procurementTypeField = value
            End Set
        End Property
        
        Public Property RepetitivePart() As String
            Get
                Return Me.repetitivePartField
            End Get
            Set
                Me.repetitivePartField = value
            End Set
        End Property
        
        Public Property RecoveryTime() As String
            Get
                Return Me.recoveryTimeField
            End Get
            Set
                Me.recoveryTimeField = value
            End Set
        End Property
        
        Public Property MinimumOrderQuantity() As String
            Get
                Return Me.minimumOrderQuantityField
            End Get
            Set
                Me.minimumOrderQuantityField = value
            End Set
        End Property
        
        Public Property IncomingGoodsInspection() As String
            Get
                Return Me.incomingGoodsInspectionField
            End Get
            Set
                Me.incomingGoodsInspectionField = value
            End Set
        End Property
        
        Public Property InspectionInstruction() As String
            Get
                Return Me.inspectionInstructionField
            End Get
            Set
                Me.inspectionInstructionField = value
            End Set
        End Property
        
        Public Property ObligatorBatch() As String
            Get
                Return Me.obligatorBatchField
            End Get
            Set
                Me.obligatorBatchField = value
            End Set
        End Property
        
        Public Property AutomaticPurchaseOrderProposal() As String
            Get
                Return Me.automaticPurchaseOrderProposalField
            End Get
            Set
                Me.automaticPurchaseOrderProposalField = value
            End Set
        End Property
        
        Public Property SupplierNo() As String
            Get
                Return Me.supplierNoField
            End Get
            Set
                Me.supplierNoField = value
            End Set
        End Property
        
        Public Property SupplierName() As String
            Get
                Return Me.supplierNameField
            End Get
            Set
                Me.supplierNameField = value
            End Set
        End Property
        
        Public Property SsdAcceleration() As String
            Get
                Return Me.ssdAccelerationField
            End Get
            Set
                Me.ssdAccelerationField = value
            End Set
        End Property
        
        Public Property FavoriteBendToolList() As String
            Get
                Return Me.favoriteBendToolListField
            End Get
            Set
                Me.favoriteBendToolListField = value
            End Set
        End Property
        
        Public Property BendAllowanceType() As String
            Get
                Return Me.bendAllowanceTypeField
            End Get
            Set
                Me.bendAllowanceTypeField = value
            End Set
        End Property
        
        Public Property KFactor() As String
            Get
                Return Me.kFactorField
            End Get
            Set
                Me.kFactorField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Serialized as &lt;WorkingPlan&gt; containing one &lt;WorkingStep&gt; per entry; a
        ''' Nothing entry is not written as an xsi:nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("WorkingStep", IsNullable:=false)>  _
        Public Property WorkingPlan() As System.Collections.Generic.List(Of PPSImportPartWorkingStep)
            Get
                Return Me.workingPlanField
            End Get
            Set
                Me.workingPlanField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written as an attribute, e.g. &lt;Part PartNo="A-100"&gt;. While it is Nothing the
        ''' attribute is omitted.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property PartNo() As String
            Get
                Return Me.partNoField
            End Get
            Set
                Me.partNoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Guarantees WorkingPlan is an empty list rather than Nothing for new and for deserialized
        ''' parts.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.workingPlanField = New System.Collections.Generic.List(Of PPSImportPartWorkingStep)
        End Sub
        
        ''' <summary>
        ''' Cache used only when a part is serialized or loaded on its own; it is separate from the
        ''' one used for whole PPSImport documents. It is built lazily without locking, like the
        ''' root class's cache.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(PPSImportPart))
                End If
                Return sSerializer
            End Get
        End Property
        Private Shared sSerializer As XmlSerializer
        
        ''' <summary>
        ''' Same buffer-and-decode steps as PPSImport.Serialize, but the root element is the part
        ''' itself, with its working steps nested inside.
        ''' </summary>
        Public Overridable Function Serialize(ByVal encoding As Encoding) As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ms = New MemoryStream()
                Dim settings As XmlWriterSettings = New XmlWriterSettings()
                settings.Encoding = encoding
                Dim writer As XmlWriter = XmlWriter.Create(ms, settings)
                Serializer.Serialize(writer, Me)
                ' Rewinds so ReadToEnd starts at the first byte written instead of at the end,
                ' which would give an empty string.
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms, encoding)
                Return sr.ReadToEnd()
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
                If (Not (ms) Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
        End Function
        
        ''' <summary>
        ''' UTF-8 shortcut for the overload above.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Return Me.Serialize(Encoding.UTF8)
        End Function
        
        ''' <summary>
        ''' Resets both out parameters, then turns any exception from parsing into a False result.
        ''' The caught exception is passed back to the caller.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As PPSImportPart, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = PPSImportPart.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        
        ''' <summary>
        ''' Success-or-failure only; the exception is collected and discarded.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As PPSImportPart) As Boolean
            Dim exception As System.Exception = Nothing
            Return PPSImportPart.Deserialize(xml, obj, exception)
        End Function
        
        ''' <summary>
        ''' The encoding in the XML declaration is not used here because the input is already a
        ''' string.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As PPSImportPart
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                ' The root must be the part type's own element, not <Part> and not <PPSImport>;
                ' otherwise the serializer throws before the cast.
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)),PPSImportPart)
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function
        
        ''' <summary>
        ''' Catches every exception from the throwing Save and reports it through the out parameter
        ''' with a False result.
        ''' </summary>
        Public Overridable Function Save(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As System.Exception) As Boolean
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
            Return Save(fileName, Encoding.UTF8, exception)
        End Function
        
        Public Overridable Sub Save(ByVal fileName As String)
            Save(fileName, Encoding.UTF8)
        End Sub
        
        ''' <summary>
        ''' The part is serialized before the file is opened, so a serialization error leaves an
        ''' existing file untouched.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As Encoding)
            Dim sr As StreamWriter = Nothing
            Try
                Dim xml As String = Serialize(encoding)
                ' Overwrites any existing file and starts it with the encoding's preamble.
                sr = New StreamWriter(fileName, false, encoding)
                sr.WriteLine(xml)
                sr.Close()
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Sub
        
        ''' <summary>
        ''' Error-reporting form of Load. obj is Nothing whenever the result is False.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As PPSImportPart, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = PPSImportPart.Load(fileName, encoding)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        
        Public Shared Function Load(ByVal fileName As String, ByRef obj As PPSImportPart, ByRef exception As System.Exception) As Boolean
            Return Load(fileName, Encoding.UTF8, obj, exception)
        End Function
        
        Public Shared Function Load(ByVal fileName As String, ByRef obj As PPSImportPart) As Boolean
            Dim exception As System.Exception = Nothing
            Return PPSImportPart.Load(fileName, obj, exception)
        End Function
        
        ''' <summary>
        ''' Reads with UTF-8 unless a byte order mark in the file names a different encoding.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String) As PPSImportPart
            Return Load(fileName, Encoding.UTF8)
        End Function
        
        ''' <summary>
        ''' Reads the whole file into memory, releases it, and then parses the text through
        ''' Deserialize.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As Encoding) As PPSImportPart
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' Throws FileNotFoundException for a missing file; the file is never created.
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs, encoding)
                Dim xml As String = sr.ReadToEnd()
                ' Closing the stream before parsing frees the file even if Deserialize throws.
                sr.Close()
                fs.Close()
                Return Deserialize(xml)
            Finally
                If (Not (fs) Is Nothing) Then
                    fs.Dispose()
                End If
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function
    End Class
    
    ''' <summary>
    ''' One step of a part's working plan. Inside a document it appears as a &lt;WorkingStep&gt;
    ''' element under &lt;WorkingPlan&gt;. Standalone, it uses the type's own root element name,
    ''' like PPSImportPart.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PPSImportPartWorkingStep
        
        ''' <summary>
        ''' All scalar values of a step are plain strings holding the XML text unchanged. Fields
        ''' whose elements are missing remain Nothing and are skipped when writing.
        ''' </summary>
        Private activityField As String
        
        Private workPlaceField As String
        
        Private targetProcessingTimeField As String
        
        Private barcodeField As String
        
        Private targetSetupTimeField As String
        
        Private targetMeasureTimeField As String
        
        Private targetRestTimeField As String
        
        Private targetLeadTimeField As String
        
        Private activityDescriptionField As String
        
        Private requestNumberField As String
        
        ''' <summary>
        ''' Kept as text in whatever format the XML uses; no date parsing or validation happens
        ''' here.
        ''' </summary>
        Private dueDateField As String
        
        Private activityCheckUpField As String
        
        Private checkUpInstructionField As String
        
        Private isQuantityDependentField As String
        
        Private useFixedCostsField As String
        
        ''' <summary>
        ''' Text only; any amount format in the XML passes through unchanged.
        ''' </summary>
        Private fixedCostsField As String
        
        Private activityFactorField As String
        
        Private monitoringFlagField As String
        
        Private feedbackFlagField As String
        
        Private erpIDField As String
        
        ''' <summary>
        ''' Created by the constructor, so a step without a &lt;Resources&gt; element still exposes
        ''' an empty list.
        ''' </summary>
        Private resourcesField As System.Collections.Generic.List(Of PPSImportPartWorkingStepResource)
        
        ''' <summary>
        ''' Carried as an attribute on &lt;WorkingStep&gt;; all other members of a step are child
        ''' elements.
        ''' </summary>
        Private operationNoField As String
        
        Public Property Activity() As String
            Get
                Return Me.activityField
            End Get
            Set
                Me.activityField = value
            End Set
        End Property
        
        Public Property WorkPlace() As String
            Get
                Return Me.workPlaceField
            End Get
            Set
                Me.workPlaceField = value
            End Set
        End Property
        
        Public Property TargetProcessingTime() As String
            Get
                Return Me.targetProcessingTimeField
            End Get
            Set
                Me.targetProcessingTimeField = value
            End Set
        End Property
        
        Public Property Barcode() As String
            Get
                Return Me.barcodeField
            End Get
            Set
                Me.barcodeField = value
            End Set
        End Property
        
        Public Property TargetSetupTime() As String
            Get
                Return Me.targetSetupTimeField
            End Get
            Set
                Me.targetSetupTimeField = value
            End Set
        End Property
        
        Public Property TargetMeasureTime() As String
            Get
                Return Me.targetMeasureTimeField
            End Get
            Set
                Me.targetMeasureTimeField = value
            End Set
        End Property
        
        Public Property TargetRestTime() As String
            Get
                Return Me.targetRestTimeField
            End Get
            Set
                Me.targetRestTimeField = value
            End Set
        End Property
        
        Public Property TargetLeadTime() As String
            Get
                Return Me.targetLeadTimeField
            End Get
            Set
                Me.targetLeadTimeField = value
            End Set
        End Property
        
        Public Property ActivityDescription() As String
            Get
                Return Me.activityDescriptionField
            End Get
            Set
                Me.activityDescriptionField = value
            End Set
        End Property
        
        Public Property RequestNumber() As String
            Get
                Return Me.requestNumberField
            End Get
            Set
                Me.requestNumberField = value
            End Set
        End Property
        
        Public Property DueDate() As String
            Get
                Return Me.dueDateField
            End Get
            Set
                Me.dueDateField = value
            End Set
        End Property
        
        Public Property ActivityCheckUp() As String
            Get
                Return Me.activityCheckUpField
            End Get
            Set
                Me.activityCheckUpField = value
            End Set
        End Property
        
        Public Property CheckUpInstruction() As String
            Get
                Return Me.checkUpInstructionField
            End Get
            Set
                Me.checkUpInstructionField = value
            End Set
        End Property
        
        Public Property IsQuantityDependent() As String
            Get
                Return Me.isQuantityDependentField
            End Get
            Set
                Me.isQuantityDependentField = value
            End Set
        End Property
        
        Public Property UseFixedCosts() As String
            Get
                Return Me.useFixedCostsField
            End Get
            Set
                Me.useFixedCostsField = value
            End Set
        End Property
        
        Public Property FixedCosts() As String
            Get
                Return Me.fixedCostsField
            End Get
            Set
                Me.fixedCostsField = value
            End Set
        End Property
        
        Public Property ActivityFactor() As String
            Get
                Return Me.activityFactorField
            End Get
            Set
                Me.activityFactorField = value
            End Set
        End Property
        
        Public Property MonitoringFlag() As String
            Get
                Return Me.monitoringFlagField
            End Get
            Set
                Me.monitoringFlagField = value
            End Set
        End Property
        
        Public Property FeedbackFlag() As String
            Get
                Return Me.feedbackFlagField
            End Get
            Set
                Me.feedbackFlagField = value
            End Set
        End Property
        
        Public Property ErpID() As String
            Get
                Return Me.erpIDField
            End Get
            Set
                Me.erpIDField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Serialized as &lt;Resources&gt; containing one &lt;Resource&gt; element per entry. A
        ''' Nothing entry is not emitted as xsi:nil.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Resource", IsNullable:=false)>  _
        Public Property Resources() As System.Collections.Generic.List(Of PPSImportPartWorkingStepResource)
            Get
                Return Me.resourcesField
            End Get
            Set
                Me.resourcesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written as an attribute, e.g. &lt;WorkingStep OperationNo="10"&gt;, and left out while
        ''' Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property OperationNo() As String
            Get
                Return Me.operationNoField
            End Get
            Set
                Me.operationNoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Ensures Resources is never Nothing for new or deserialized steps unless a caller assigns
        ''' Nothing through the setter.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.resourcesField = New System.Collections.Generic.List(Of PPSImportPartWorkingStepResource)
        End Sub
        
        ''' <summary>
        ''' Separate lazily built cache for serializing a single step on its own; there is no
        ''' locking, as in the other classes.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(PPSImportPartWorkingStep))
                End If
                Return sSerializer
            End Get
        End Property
        Private Shared sSerializer As XmlSerializer
        
        ''' <summary>
        ''' Serializes the step and its resources into a memory buffer, rewinds, and decodes the
        ''' bytes back into a single-line string with an XML declaration.
        ''' </summary>
        Public Overridable Function Serialize(ByVal encoding As Encoding) As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ms = New MemoryStream()
                Dim settings As XmlWriterSettings = New XmlWriterSettings()
                settings.Encoding = encoding
                Dim writer As XmlWriter = XmlWriter.Create(ms, settings)
                Serializer.Serialize(writer, Me)
                ' Without rewinding, the reader would start at the end of the written data and
                ' return an empty string.
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms, encoding)
                Return sr.ReadToEnd()
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
                If (Not (ms) Is Nothing) Then
                    ms.Dispose()
                End If
            End Try
        End Function
        
        ''' <summary>
        ''' Default encoding is UTF-8, the same as the other classes' parameterless Serialize.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Return Me.Serialize(System.Text.Encoding.UTF8)
        End Function
        
        ''' <summary>
        ''' Clears the out parameters and converts any exception into a False result, with the
        ''' exception passed back to the caller.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As PPSImportPartWorkingStep, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = PPSImportPartWorkingStep.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As PPSImportPartWorkingStep) As Boolean
            Dim exception As System.Exception = Nothing
            Return PPSImportPartWorkingStep.Deserialize(xml, obj, exception)
        End Function
        
        ''' <summary>
        ''' Parses a step from a string whose root is the step type's own element; a
        ''' &lt;WorkingStep&gt; element cut out of a full document does not match.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As PPSImportPartWorkingStep
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                ' A wrong root element or malformed XML makes the serializer throw here; the
                ' exception propagates to the caller.
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)),PPSImportPartWorkingStep)
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function
        
        ''' <summary>
        ''' Error-reporting wrapper; any exception from the throwing Save becomes a False result
        ''' with the exception in the out parameter.
        ''' </summary>
        Public Overridable Function Save(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As System.Exception) As Boolean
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
            Return Save(fileName, Encoding.UTF8, exception)
        End Function
        
        Public Overridable Sub Save(ByVal fileName As String)
            Save(fileName, Encoding.UTF8)
        End Sub
        
        ''' <summary>
        ''' Serializes first and opens the file second, so a serialization failure does not truncate
        ''' an existing file.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String, ByVal encoding As Encoding)
            Dim sr As StreamWriter = Nothing
            Try
                Dim xml As String = Serialize(encoding)
                ' Overwrites the target and writes the encoding's preamble before the XML text.
                sr = New StreamWriter(fileName, false, encoding)
                sr.WriteLine(xml)
                sr.Close()
            Finally
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Sub
        
        ''' <summary>
        ''' obj is reset to Nothing and only assigned when loading succeeds, so a False result
        ''' always comes with obj = Nothing.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As PPSImportPartWorkingStep, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = PPSImportPartWorkingStep.Load(fileName, encoding)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        
        Public Shared Function Load(ByVal fileName As String, ByRef obj As PPSImportPartWorkingStep, ByRef exception As System.Exception) As Boolean
            Return Load(fileName, Encoding.UTF8, obj, exception)
        End Function
        
        Public Shared Function Load(ByVal fileName As String, ByRef obj As PPSImportPartWorkingStep) As Boolean
            Dim exception As System.Exception = Nothing
            Return PPSImportPartWorkingStep.Load(fileName, obj, exception)
        End Function
        
        Public Shared Function Load(ByVal fileName As String) As PPSImportPartWorkingStep
            Return Load(fileName, Encoding.UTF8)
        End Function
        
        ''' <summary>
        ''' Reads the whole file as text, closes it, and parses the result through Deserialize.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String, ByVal encoding As Encoding) As PPSImportPartWorkingStep
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' A missing file throws FileNotFoundException; the file is opened read-only.
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs, encoding)
                Dim xml As String = sr.ReadToEnd()
                ' The reader and stream are closed before parsing, so the file is released even
                ' when Deserialize throws.
                sr.Close()
                fs.Close()
                Return Deserialize(xml)
            Finally
                If (Not (fs) Is Nothing) Then
                    fs.Dispose()
                End If
                If (Not (sr) Is Nothing) Then
                    sr.Dispose()
                End If
            End Try
        End Function
    End Class
    
End Namespace
