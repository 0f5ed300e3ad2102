' Defines XML-serializable data classes for a material export: additional shapes, boards, end
' shapes, and the name/value properties the other three carry in lists. Members marked with
' XmlAttributeAttribute become attributes of the owning element, while list and object properties
' become nested child elements. Each class keeps one shared XmlSerializer for its own type.
' Serialize renders the object to text through an in-memory stream, and Save writes that text to a
' file. Load reads a whole file into a string and passes it to the string Deserialize. The Boolean
' overloads wrap the throwing versions and report failure through a False result and an output
' exception.
Imports System.Xml
Imports System.Xml.Serialization



Namespace MaterialExportXml

    ''' <summary>
    ''' Models one additional shape. Identity, text, type, position, allowed-edge settings and the
    ''' removed flag are attributes, and the Properties list and Profil element are children. The
    ''' XmlRoot marker lets an AdditionalShape be the root of its own document, which is what
    ''' Serialize, Save, Deserialize and Load produce and expect.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),
    System.SerializableAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.eficad.com//SWOODMat"),
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=True)>
    Public Class AdditionalShape
        ''' <summary>
        ''' Starts as Nothing and is never allocated by this class, so callers must assign a list
        ''' before adding items to it.
        ''' </summary>
        Private propertiesField As System.Collections.Generic.List(Of [Property])

        ''' <summary>
        ''' Has no attribute marker, so it is written as a nested child element built from its own
        ''' type's members.
        ''' </summary>
        Private profilField As ProfilDataElement

        ''' <summary>
        ''' A Long, so identifiers beyond the Integer range survive a round trip; an absent ID
        ''' attribute on load leaves it at 0.
        ''' </summary>
        Private idField As Long

        Private nameField As String

        Private descriptionField As String

        ''' <summary>
        ''' Enum attributes are written and read by member name, so renaming an enum member changes
        ''' the XML text, and files holding the old name then fail to load.
        ''' </summary>
        Private additionalShapeTypeField As AdditionalShapeType_e

        Private positionField As AdditionalShapePosition_e

        Private allowedEdgesField As AdditionalShapeAllowedEdges_e

        ''' <summary>
        ''' Same name-based enum mapping as the other enum attributes; an unknown name in the file
        ''' makes deserialization throw.
        ''' </summary>
        Private allowedStockEdgesField As AdditionalShapeAllowedStockEdges_e

        ''' <summary>
        ''' Written as true or false; when the attribute is missing on load the field keeps its
        ''' default of False.
        ''' </summary>
        Private isRemovedFromEBField As Boolean

        Public Property Properties() As System.Collections.Generic.List(Of [Property])
            Get
                Return propertiesField
            End Get
            Set
                propertiesField = value
            End Set
        End Property

        Public Property Profil() As ProfilDataElement
            Get
                Return profilField
            End Get
            Set
                profilField = value
            End Set
        End Property

        ''' <summary>
        ''' The attribute marker puts ID on the AdditionalShape element itself; removing it would
        ''' turn ID into a child element and change the file layout existing readers rely on.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property ID() As Long
            Get
                Return idField
            End Get
            Set
                idField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Name() As String
            Get
                Return nameField
            End Get
            Set
                nameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Description() As String
            Get
                Return descriptionField
            End Get
            Set
                descriptionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property AdditionalShapeType() As AdditionalShapeType_e
            Get
                Return additionalShapeTypeField
            End Get
            Set
                additionalShapeTypeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Position() As AdditionalShapePosition_e
            Get
                Return positionField
            End Get
            Set
                positionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property AllowedEdges() As AdditionalShapeAllowedEdges_e
            Get
                Return allowedEdgesField
            End Get
            Set
                allowedEdgesField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property AllowedStockEdges() As AdditionalShapeAllowedStockEdges_e
            Get
                Return allowedStockEdgesField
            End Get
            Set
                allowedStockEdgesField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property IsRemovedFromEB() As Boolean
            Get
                Return isRemovedFromEBField
            End Get
            Set
                isRemovedFromEBField = value
            End Set
        End Property

#Region "Serialization"

        ''' <summary>
        ''' Shared across all instances of this class; building an XmlSerializer is expensive, so it
        ''' is created once and reused.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get

                ' Built on first use, so the cost falls on the first Serialize, Deserialize, Save
                ' or Load call rather than on type loading.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(AdditionalShape))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current AdditionalShape object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String

            ' Both locals start as Nothing so the Finally block can tell which of them were
            ' actually created before any failure.
            Dim streamReader As System.IO.StreamReader = Nothing
            Dim memoryStream As System.IO.MemoryStream = Nothing
            Try
                memoryStream = New System.IO.MemoryStream()
                ' The serializer writes encoded XML bytes for the whole object graph, including
                ' the Properties and Profil children, into the memory stream.
                Serializer.Serialize(memoryStream, Me)
                ' Rewinding is required; after writing, the position sits at the end, and without
                ' the Seek the reader would return an empty string.
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

                ' The reader turns the bytes back into a string, using any byte-order mark the
                ' writer emitted to choose the encoding.
                streamReader = New System.IO.StreamReader(memoryStream)
                Return streamReader.ReadToEnd()
            Finally
                ' Disposing the reader also closes the memory stream it wraps; the second Dispose
                ' below then acts on a closed stream, which is allowed.
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If

                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose()
                End If

            End Try
        End Function

        ''' <summary>
        ''' Deserializes workflow markup into an AdditionalShape object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output AdditionalShape object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>True if this AdditionalShape is deserialized, False otherwise</returns>
        Public Shared Function Deserialize(
                                ByVal xml As String,
                                ByRef obj As AdditionalShape,
                                ByRef exception As System.Exception) As Boolean
            ' Outputs are reset first, so on failure the caller gets obj as Nothing with exception
            ' set, and on success exception stays Nothing.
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
        ''' Same as the overload above but discards the exception details, leaving only the True or
        ''' False result.
        ''' </summary>
        Public Shared Function Deserialize(
                                ByVal xml As String,
                                ByRef obj As AdditionalShape
                                ) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Throwing variant that the Boolean overloads and Load build on; a Nothing argument throws
        ''' ArgumentNullException from the StringReader constructor.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As AdditionalShape

            Dim stringReader As System.IO.StringReader = Nothing
            Try
                stringReader = New System.IO.StringReader(xml)
                ' The root element must be named for this class in the namespace given by XmlRoot;
                ' any other root makes the serializer throw InvalidOperationException.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),
                                AdditionalShape)
            Finally
                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Turns any failure from the throwing Save, such as a missing directory or denied access,
        ''' into a False result plus the exception.
        ''' </summary>
        Public Overridable Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Save(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Serializes before touching the file, so if serialization throws, an existing target file
        ''' is left untouched.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String)
            Dim streamWriter As System.IO.StreamWriter = Nothing
            Try
                Dim xmlString As String = Me.Serialize()
                Dim xmlFile As System.IO.FileInfo = New System.IO.FileInfo(fileName)

                ' CreateText creates the file or truncates an existing one, and writes UTF-8 text.
                streamWriter = xmlFile.CreateText()
                ' WriteLine adds a line terminator after the XML, so the file is one newline
                ' longer than the Serialize result; Deserialize ignores the trailing whitespace.
                streamWriter.WriteLine(xmlString)
                ' Close flushes the text on the normal path; the Finally Dispose covers an
                ' exception after the writer opened and is harmless after Close.
                streamWriter.Close()
            Finally
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If

            End Try
        End Sub

        ''' <summary>
        ''' A missing file, unreadable file or invalid XML all end here as a False result, with obj
        ''' left as Nothing.
        ''' </summary>
        Public Shared Function Load(
                        ByVal fileName As String,
                        ByRef obj As AdditionalShape,
                        ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Load(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Convenience overload for callers that only need to know whether loading succeeded.
        ''' </summary>
        Public Shared Function Load(
                       ByVal fileName As String,
                       ByRef obj As AdditionalShape) As Boolean
            Dim exception As System.Exception = Nothing
            Return Load(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' Reads the entire file into memory first and parses afterwards, so both streams are
        ''' closed before deserialization runs.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String) As AdditionalShape
            Dim fileStream As System.IO.FileStream = Nothing
            Dim streamReader As System.IO.StreamReader = Nothing
            Try
                ' FileMode.Open requires the file to exist, otherwise FileNotFoundException;
                ' read-only access means no write permission is needed.
                fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                ' Decodes as UTF-8 unless a byte-order mark names another encoding, which matches
                ' the UTF-8 text Save writes.
                streamReader = New System.IO.StreamReader(fileStream)
                Dim xmlString As String = streamReader.ReadToEnd()
                streamReader.Close()
                fileStream.Close()

                ' Uses the string Deserialize, so files and in-memory text go through the same
                ' parsing and root-name checks.
                Return AdditionalShape.Deserialize(xmlString)
            Finally
                If (Not (fileStream) Is Nothing) Then
                    fileStream.Dispose()
                End If
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If
            End Try
        End Function
#End Region
    End Class

    ''' <summary>
    ''' A single name/value pair with both parts as attributes, used as the item type of the
    ''' Properties lists on AdditionalShape, Board and EndShape. It can also be saved or loaded
    ''' alone as its own root element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),
    System.SerializableAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.eficad.com//SWOODMat"),
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=True)>
    Public Class [Property]

        ''' <summary>
        ''' Nothing here enforces unique names, so a Properties list may hold several entries with
        ''' the same Name.
        ''' </summary>
        Private nameField As String

        ''' <summary>
        ''' Kept as text; any number, flag or other typed value must be formatted and parsed by the
        ''' caller.
        ''' </summary>
        Private valueField As String

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Name() As String
            Get
                Return nameField
            End Get
            Set
                nameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Value() As String
            Get
                Return valueField
            End Get
            Set
                valueField = value
            End Set
        End Property

#Region "Serialization"

        ''' <summary>
        ''' This serializer is separate from the other classes' caches because it is built for the
        ''' Property type as a root.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get

                ' Lazily created on first access and then kept for the rest of the process.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType([Property]))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current Property object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String

            Dim streamReader As System.IO.StreamReader = Nothing
            Dim memoryStream As System.IO.MemoryStream = Nothing
            Try
                memoryStream = New System.IO.MemoryStream()
                ' Writes this single pair as a root element carrying Name and Value attributes; a
                ' Nothing value leaves its attribute out.
                Serializer.Serialize(memoryStream, Me)
                ' Moves back to the start so the following ReadToEnd sees the whole written
                ' document.
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

                streamReader = New System.IO.StreamReader(memoryStream)
                Return streamReader.ReadToEnd()
            Finally
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If

                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose()
                End If

            End Try
        End Function

        ''' <summary>
        ''' Deserializes workflow markup into an Property object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output Property object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>True if this Property is deserialized, False otherwise</returns>
        Public Shared Function Deserialize(
                                ByVal xml As String,
                                ByRef obj As [Property],
                                ByRef exception As System.Exception) As Boolean
            ' Clears both outputs before trying, so stale values from a previous call never
            ' survive a failure.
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
        ''' Drops the exception details and passes only the success flag back.
        ''' </summary>
        Public Shared Function Deserialize(
                                ByVal xml As String,
                                ByRef obj As [Property]
                                ) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Parses text whose root is a Property element; a missing Value attribute leaves Value as
        ''' Nothing rather than an empty string.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As [Property]

            Dim stringReader As System.IO.StringReader = Nothing
            Try
                stringReader = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),
                                [Property])
            Finally
                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Wraps the throwing Save so file-system errors come back as False with the exception set.
        ''' </summary>
        Public Overridable Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Save(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Same order as the other classes: the XML is built before the file is opened, so a
        ''' failure while serializing does not truncate the file.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String)
            Dim streamWriter As System.IO.StreamWriter = Nothing
            Try
                Dim xmlString As String = Me.Serialize()
                Dim xmlFile As System.IO.FileInfo = New System.IO.FileInfo(fileName)

                streamWriter = xmlFile.CreateText()
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If

            End Try
        End Sub

        ''' <summary>
        ''' Catches any failure of the throwing Load, leaving obj as Nothing and the exception set.
        ''' </summary>
        Public Shared Function Load(
                        ByVal fileName As String,
                        ByRef obj As [Property],
                        ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Load(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Load(
                       ByVal fileName As String,
                       ByRef obj As [Property]) As Boolean
            Dim exception As System.Exception = Nothing
            Return Load(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' Reads the file completely, closes it, then parses the text with the string Deserialize.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String) As [Property]
            Dim fileStream As System.IO.FileStream = Nothing
            Dim streamReader As System.IO.StreamReader = Nothing
            Try
                ' Throws FileNotFoundException when the path does not exist, which the Boolean
                ' overloads catch.
                fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                streamReader = New System.IO.StreamReader(fileStream)
                Dim xmlString As String = streamReader.ReadToEnd()
                streamReader.Close()
                fileStream.Close()

                Return [Property].Deserialize(xmlString)
            Finally
                If (Not (fileStream) Is Nothing) Then
                    fileStream.Dispose()
                End If
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If
            End Try
        End Function
#End Region
    End Class

    ''' <summary>
    ''' Describes a stock board: dimensions, grain, quantity, cost, material and supplier data,
    ''' nesting settings and top and bottom faces as attributes. Two lists, excluded machine names
    ''' and free-form properties, are child elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),
    System.SerializableAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.eficad.com//SWOODMat"),
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=True)>
    Public Class Board

        ''' <summary>
        ''' A list of plain strings, written as a child element holding one string element per
        ''' entry; it starts as Nothing until a caller assigns it.
        ''' </summary>
        Private machinesNotAllowField As System.Collections.Generic.List(Of String)

        Private propertiesField As System.Collections.Generic.List(Of [Property])

        Private nameField As String

        Private descriptionField As String

        Private boardTypeField As BoardType_e

        ''' <summary>
        ''' Doubles are written in culture-invariant form, so a file reads the same on machines
        ''' using a comma as decimal separator.
        ''' </summary>
        Private lengthField As Double

        Private widthField As Double

        ''' <summary>
        ''' No unit conversion or range check is applied; the stored value is exactly what the
        ''' caller set or the file contained.
        ''' </summary>
        Private thicknessField As Double

        Private grainDirectionField As GrainDirection_e

        ''' <summary>
        ''' An Integer attribute; a non-numeric or out-of-range value in the file makes the whole
        ''' Board fail to load.
        ''' </summary>
        Private quantityField As Integer

        Private costField As Double

        ''' <summary>
        ''' Stored as an Integer here, while the shape classes use Long identifiers, so values above
        ''' the Integer range cannot round-trip through this field.
        ''' </summary>
        Private materialIDField As Integer

        Private referenceField As String

        Private supplierField As String

        Private supplierReferenceField As String

        ''' <summary>
        ''' Enum attributes use member names in the XML, so the enum's names are part of the file
        ''' format.
        ''' </summary>
        Private nestingCornerField As NestingCorner_e

        Private nestingDirectionField As NestingDirection_e

        Private nestingUniformCollarField As Double

        Private defaultNestPriorityField As Integer

        Private materiauxField As String

        Private topMaterialField As String

        ''' <summary>
        ''' Stored as given with no normalization, so values such as 0 and 360 stay distinct.
        ''' </summary>
        Private topGrainAngleField As Double

        Private bottomMaterialField As String

        Private bottomGrainAngleField As Double

        ''' <summary>
        ''' Written as true or false; when absent on load it keeps the default False.
        ''' </summary>
        Private canFlipTopBottomField As Boolean

        ''' <summary>
        ''' No attribute marker, so this list is emitted as a nested element rather than an
        ''' attribute.
        ''' </summary>
        Public Property MachinesNotAllow() As System.Collections.Generic.List(Of String)
            Get
                Return machinesNotAllowField
            End Get
            Set
                machinesNotAllowField = value
            End Set
        End Property

        Public Property Properties() As System.Collections.Generic.List(Of [Property])
            Get
                Return propertiesField
            End Get
            Set
                propertiesField = value
            End Set
        End Property

        ''' <summary>
        ''' Each attribute marker from here on keeps the value on the Board element itself rather
        ''' than in a child element.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Name() As String
            Get
                Return nameField
            End Get
            Set
                nameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Description() As String
            Get
                Return descriptionField
            End Get
            Set
                descriptionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property BoardType() As BoardType_e
            Get
                Return boardTypeField
            End Get
            Set
                boardTypeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Length() As Double
            Get
                Return lengthField
            End Get
            Set
                lengthField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Width() As Double
            Get
                Return widthField
            End Get
            Set
                widthField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Thickness() As Double
            Get
                Return thicknessField
            End Get
            Set
                thicknessField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property GrainDirection() As GrainDirection_e
            Get
                Return grainDirectionField
            End Get
            Set
                grainDirectionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Quantity() As Integer
            Get
                Return quantityField
            End Get
            Set
                quantityField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Cost() As Double
            Get
                Return costField
            End Get
            Set
                costField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property MaterialID() As Integer
            Get
                Return materialIDField
            End Get
            Set
                materialIDField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Reference() As String
            Get
                Return referenceField
            End Get
            Set
                referenceField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Supplier() As String
            Get
                Return supplierField
            End Get
            Set
                supplierField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property SupplierReference() As String
            Get
                Return supplierReferenceField
            End Get
            Set
                supplierReferenceField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property NestingCorner() As NestingCorner_e
            Get
                Return nestingCornerField
            End Get
            Set
                nestingCornerField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property NestingDirection() As NestingDirection_e
            Get
                Return nestingDirectionField
            End Get
            Set
                nestingDirectionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property NestingUniformCollar() As Double
            Get
                Return nestingUniformCollarField
            End Get
            Set
                nestingUniformCollarField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property DefaultNestPriority() As Integer
            Get
                Return defaultNestPriorityField
            End Get
            Set
                defaultNestPriorityField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Materiaux() As String
            Get
                Return materiauxField
            End Get
            Set
                materiauxField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property TopMaterial() As String
            Get
                Return topMaterialField
            End Get
            Set
                topMaterialField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property TopGrainAngle() As Double
            Get
                Return topGrainAngleField
            End Get
            Set
                topGrainAngleField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property BottomMaterial() As String
            Get
                Return bottomMaterialField
            End Get
            Set
                bottomMaterialField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property BottomGrainAngle() As Double
            Get
                Return bottomGrainAngleField
            End Get
            Set
                bottomGrainAngleField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property CanFlipTopBottom() As Boolean
            Get
                Return canFlipTopBottomField
            End Get
            Set
                canFlipTopBottomField = value
            End Set
        End Property

#Region "Serialization"

        ''' <summary>
        ''' Per-class cache; it serializes the whole Board, including both child lists, through one
        ''' instance.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get

                ' First access builds the serializer, and later calls reuse it.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Board))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current Board object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String

            Dim streamReader As System.IO.StreamReader = Nothing
            Dim memoryStream As System.IO.MemoryStream = Nothing
            Try
                memoryStream = New System.IO.MemoryStream()
                ' Writes the full board, attributes plus the MachinesNotAllow and Properties
                ' elements, into the memory stream.
                Serializer.Serialize(memoryStream, Me)
                ' Without rewinding, ReadToEnd would start at the end of the written data and
                ' return nothing.
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

                streamReader = New System.IO.StreamReader(memoryStream)
                Return streamReader.ReadToEnd()
            Finally
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If

                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose()
                End If

            End Try
        End Function

        ''' <summary>
        ''' Deserializes workflow markup into an Board object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output Board object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>True if this Board is deserialized, False otherwise</returns>
        Public Shared Function Deserialize(
                                ByVal xml As String,
                                ByRef obj As Board,
                                ByRef exception As System.Exception) As Boolean
            ' Reset outputs so a failed call cannot leave an earlier Board or error behind.
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As System.Exception
                ' The exception from the string Deserialize, often an InvalidOperationException
                ' for bad XML or bad attribute values, is handed back instead of thrown.
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(
                                ByVal xml As String,
                                ByRef obj As Board
                                ) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Throws on Nothing input, on malformed XML, and on a root that is not a Board element in
        ''' the XmlRoot namespace.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As Board

            Dim stringReader As System.IO.StringReader = Nothing
            Try
                stringReader = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),
                                Board)
            Finally
                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Reports failure through the return value and the exception output instead of throwing.
        ''' </summary>
        Public Overridable Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Save(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Builds the XML string before opening the file, so a failure in Serialize leaves any
        ''' existing file unchanged.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String)
            Dim streamWriter As System.IO.StreamWriter = Nothing
            Try
                Dim xmlString As String = Me.Serialize()
                Dim xmlFile As System.IO.FileInfo = New System.IO.FileInfo(fileName)

                ' Overwrites an existing file of the same name without warning.
                streamWriter = xmlFile.CreateText()
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If

            End Try
        End Sub

        ''' <summary>
        ''' Boolean wrapper over the throwing Load; every exception is caught and returned through
        ''' the exception output.
        ''' </summary>
        Public Shared Function Load(
                        ByVal fileName As String,
                        ByRef obj As Board,
                        ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Load(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Load(
                       ByVal fileName As String,
                       ByRef obj As Board) As Boolean
            Dim exception As System.Exception = Nothing
            Return Load(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' Two stages: reading the file, then parsing the text; the streams are closed between
        ''' them, so the file is not held open while parsing.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String) As Board
            Dim fileStream As System.IO.FileStream = Nothing
            Dim streamReader As System.IO.StreamReader = Nothing
            Try
                ' Requires an existing file and opens it read-only.
                fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                streamReader = New System.IO.StreamReader(fileStream)
                Dim xmlString As String = streamReader.ReadToEnd()
                streamReader.Close()
                fileStream.Close()

                ' Parsing errors surface here as exceptions from the string Deserialize, after the
                ' file has already been closed.
                Return Board.Deserialize(xmlString)
            Finally
                If (Not (fileStream) Is Nothing) Then
                    fileStream.Dispose()
                End If
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If
            End Try
        End Function
#End Region
    End Class

    ''' <summary>
    ''' Describes an end shape by name, ID, description, a path string and a radius, plus a
    ''' free-form Properties list. Like the other classes it can be the root of its own XML
    ''' document.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),
    System.SerializableAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.eficad.com//SWOODMat"),
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=True)>
    Public Class EndShape

        ''' <summary>
        ''' Starts as Nothing and is serialized as a child element only when assigned.
        ''' </summary>
        Private propertiesField As System.Collections.Generic.List(Of [Property])

        Private nameField As String

        ''' <summary>
        ''' A Long like AdditionalShape.ID; absent on load it becomes 0.
        ''' </summary>
        Private idField As Long

        Private descriptionField As String

        ''' <summary>
        ''' Kept as plain text; nothing in this class checks whether the path exists or resolves it.
        ''' </summary>
        Private pathField As String

        ''' <summary>
        ''' Written in culture-invariant number form; the class applies no range check, so zero or
        ''' negative values pass through unchanged.
        ''' </summary>
        Private radiusField As Double

        Public Property Properties() As System.Collections.Generic.List(Of [Property])
            Get
                Return propertiesField
            End Get
            Set
                propertiesField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Name() As String
            Get
                Return nameField
            End Get
            Set
                nameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property ID() As Long
            Get
                Return idField
            End Get
            Set
                idField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Description() As String
            Get
                Return descriptionField
            End Get
            Set
                descriptionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Path() As String
            Get
                Return pathField
            End Get
            Set
                pathField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property Radius() As Double
            Get
                Return radiusField
            End Get
            Set
                radiusField = value
            End Set
        End Property

#Region "Serialization"

        ''' <summary>
        ''' Separate cache for EndShape, built on the first serialization call and reused
        ''' afterwards.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get

                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(EndShape))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current EndShape object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String

            Dim streamReader As System.IO.StreamReader = Nothing
            Dim memoryStream As System.IO.MemoryStream = Nothing
            Try
                memoryStream = New System.IO.MemoryStream()
                ' Writes this EndShape, including any Properties children, as the document root.
                Serializer.Serialize(memoryStream, Me)
                ' Rewinding is what makes the following ReadToEnd return the XML instead of an
                ' empty string.
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

                streamReader = New System.IO.StreamReader(memoryStream)
                Return streamReader.ReadToEnd()
            Finally
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If

                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose()
                End If

            End Try
        End Function

        ''' <summary>
        ''' Deserializes workflow markup into an EndShape object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output EndShape object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>True if this EndShape is deserialized, False otherwise</returns>
        Public Shared Function Deserialize(
                                ByVal xml As String,
                                ByRef obj As EndShape,
                                ByRef exception As System.Exception) As Boolean
            ' Both outputs are cleared before the attempt, so callers can rely on obj being
            ' Nothing whenever False is returned.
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
        ''' For callers that only need a yes or no answer; the exception is created locally and
        ''' dropped.
        ''' </summary>
        Public Shared Function Deserialize(
                                ByVal xml As String,
                                ByRef obj As EndShape
                                ) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Root element name and namespace must match EndShape's XmlRoot, or the serializer throws
        ''' InvalidOperationException.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As EndShape

            Dim stringReader As System.IO.StringReader = Nothing
            Try
                stringReader = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)),
                                EndShape)
            Finally
                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' File errors from the throwing Save are caught and returned through the exception output.
        ''' </summary>
        Public Overridable Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                Save(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The XML is built first; only after that succeeds is the target file created or
        ''' truncated.
        ''' </summary>
        Public Overridable Sub Save(ByVal fileName As String)
            Dim streamWriter As System.IO.StreamWriter = Nothing
            Try
                Dim xmlString As String = Me.Serialize()
                Dim xmlFile As System.IO.FileInfo = New System.IO.FileInfo(fileName)

                streamWriter = xmlFile.CreateText()
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If

            End Try
        End Sub

        ''' <summary>
        ''' Catches any failure from reading or parsing and reports it with a False result.
        ''' </summary>
        Public Shared Function Load(
                        ByVal fileName As String,
                        ByRef obj As EndShape,
                        ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Load(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Load(
                       ByVal fileName As String,
                       ByRef obj As EndShape) As Boolean
            Dim exception As System.Exception = Nothing
            Return Load(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' Reads the file in full, closes the streams, and then parses the text through the string
        ''' Deserialize.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String) As EndShape
            Dim fileStream As System.IO.FileStream = Nothing
            Dim streamReader As System.IO.StreamReader = Nothing
            Try
                ' FileMode.Open makes a missing file throw FileNotFoundException instead of
                ' creating an empty one.
                fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                streamReader = New System.IO.StreamReader(fileStream)
                Dim xmlString As String = streamReader.ReadToEnd()
                streamReader.Close()
                fileStream.Close()

                Return EndShape.Deserialize(xmlString)
            Finally
                If (Not (fileStream) Is Nothing) Then
                    fileStream.Dispose()
                End If
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If
            End Try
        End Function
#End Region
    End Class
End Namespace
