' Saves a PrintConfiguration to an XML file and loads it back, mapping each item's public
' properties to child elements by reflection. SaveXml builds the document through
' PrintConfigurationToXml, which writes one element per input format, output format, output group,
' user and group and fills it through PropertiesFromItemInstaceToXml. LoadXml parses the file and
' XmlToPrintConfiguration rebuilds the items through XmlToPropertiesFromItemInstace. Both
' directions use GetPropertyInfo to choose how each property is encoded: enums as numbers,
' password properties encrypted by the nested Crypto class, list-attributed values with an Index
' attribute, and bitmaps as Base64. Assignments refer to formats by Guid, so formats must be
' loaded before the groups that use them.
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml

Friend Class XmlUtils

    ''' <summary>
    ''' Name of the document element; loading looks for it with SelectNodes from the document, so it
    ''' must be the root.
    ''' </summary>
    Private Const CRootNode As String = "PrintConfiguration"
    ''' <summary>
    ''' Written as the root's Version attribute on save; also used as the default on load when the
    ''' attribute is absent or empty.
    ''' </summary>
    Private Const CVersion As String = "1"

    ''' <summary>
    ''' Returns False without any message when the file does not exist. A parse or load exception is
    ''' shown in a critical message box and also yields False. Loaded items are appended to whatever
    ''' the configuration's lists already hold.
    ''' </summary>
    Public Shared Function LoadXml(file As String, cls As PrintConfiguration) As Boolean
        If System.IO.File.Exists(file) Then
            Try
                Dim xmlDoc As New XmlDocument()
                xmlDoc.Load(file)
                XmlToPrintConfiguration(xmlDoc, cls)
                Return True
            Catch ex As Exception
                MsgBox(My.Resources.Language.Msg_ErrorCreateXml & " (Print Configuration)" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Print Configuration")
            End Try
        End If
        Return False
    End Function

    ''' <summary>
    ''' Any exception while building or writing the document is reported in a message box and turned
    ''' into a False result. Saving sorts the configuration's lists in place as a side effect.
    ''' </summary>
    Public Shared Function SaveXml(file As String, cls As PrintConfiguration) As Boolean
        Try
            Dim xmlDoc As XmlDocument = PrintConfigurationToXml(cls)
            xmlDoc.Save(file)
            Return True
        Catch ex As Exception
            MsgBox(My.Resources.Language.Msg_ErrorCreateXml & " (Print Configuration)" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Print Configuration")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns False when the root element is missing or selecting it throws; in that case nothing
    ''' is added to the configuration. Loading reads only the Version attribute from the root.
    ''' </summary>
    Private Shared Function XmlToPrintConfiguration(xmlDoc As XmlDocument, ByRef cls As PrintConfiguration) As Boolean
        Dim rootList As XmlNodeList
        Dim version As String
        Dim xmlAction As XmlElement
        Try
            rootList = xmlDoc.SelectNodes(CRootNode)
            If rootList.Count > 0 Then
                xmlAction = rootList.Item(0)

                version = ReadNodeAttribute(xmlAction, "Version", CVersion)
            Else
                Return False
            End If
            rootList = Nothing
        Catch
            Return False
        End Try

        ' Creates a configuration only when none was passed in.
        If cls Is Nothing Then cls = New PrintConfiguration()

        With xmlAction
            ' Input and output formats are read and sorted first, because the assignment lookups
            ' below resolve Guids against these lists.
            For Each xmlX As XmlElement In .SelectNodes("InputFormat")
                Dim cls1 As New InputFormat
                XmlToPropertiesFromItemInstace(cls1, xmlX, version)
                cls.InputFormats.Add(cls1)
            Next
            ' Ordinal comparison sorts by raw character codes, so "B" comes before "a".
            cls.InputFormats.Sort(Function(x, y) String.Compare(x.Name, y.Name, StringComparison.Ordinal))
            For Each xmlX As XmlElement In .SelectNodes("OutputFormat")
                Dim cls1 As New OutputFormat
                XmlToPropertiesFromItemInstace(cls1, xmlX, version)
                cls.OutputFormats.Add(cls1)
            Next
            cls.OutputFormats.Sort(Function(x, y) String.Compare(x.Name, y.Name, StringComparison.Ordinal))
            For Each xmlX As XmlElement In .SelectNodes("OutputGroup")
                ' The group is built with the configuration and its properties are filled before
                ' its Assignments are copied, so the snapshot reflects the loaded group.
                Dim cls1 As New OutputGroup(cls)
                XmlToPropertiesFromItemInstace(cls1, xmlX, version)
                cls.OutputGroups.Add(cls1)
                ' Assignments are not created from the XML; each stored Assignment only updates an
                ' existing entry whose InputFormat is the same instance as the one found by Guid.
                Dim lstI As List(Of InputOutputFormat) = cls1.Assignments.ToList
                For Each xmlX2 As XmlElement In xmlX.SelectNodes("Assignment")
                    Dim inFormat As InputFormat = cls.GetInputFormatByGuid(ReadNodeAttribute(xmlX2, "InputFormat"))
                    Dim outFormat = cls.GetOutputFormatByGuid(ReadNodeAttribute(xmlX2, "OutputFormat"))
                    ' An assignment is skipped when either Guid matches no loaded format, or when
                    ' the group has no entry for that input format.
                    If Not inFormat Is Nothing AndAlso Not outFormat Is Nothing Then
                        Dim s = lstI.Where(Function(iof As InputOutputFormat) iof.InputFormat Is inFormat)
                        If s.Count > 0 Then
                            s(0).OutputFormat = outFormat
                        End If
                    End If
                Next
            Next
            For Each xmlX As XmlElement In .SelectNodes("Group")
                Dim cls1 As New Group(cls)
                XmlToPropertiesFromItemInstace(cls1, xmlX, version)
                cls.Groups.Add(cls1)
                ' Same matching scheme as for output groups, but the second Guid selects an
                ' alternative input format from the same input format list.
                Dim lstI As List(Of InputInputFormat) = cls1.Assignments.ToList
                For Each xmlX2 As XmlElement In xmlX.SelectNodes("Assignment")
                    Dim inFormat As InputFormat = cls.GetInputFormatByGuid(ReadNodeAttribute(xmlX2, "InputFormat"))
                    Dim altFormat = cls.GetInputFormatByGuid(ReadNodeAttribute(xmlX2, "AlternativeInputFormat"))
                    If Not inFormat Is Nothing AndAlso Not altFormat Is Nothing Then
                        Dim s = lstI.Where(Function(iof As InputInputFormat) iof.InputFormat Is inFormat)
                        If s.Count > 0 Then
                            s(0).AlternativeInputFormat = altFormat
                        End If
                    End If
                Next
            Next
            cls.Groups.Sort(Function(x, y) String.Compare(x.Name, y.Name, StringComparison.Ordinal))
            For Each xmlX As XmlElement In .SelectNodes("User")
                Dim cls1 As New User(cls)
                XmlToPropertiesFromItemInstace(cls1, xmlX, version)
                cls.Users.Add(cls1)
            Next
            cls.Users.Sort(Function(x, y) String.Compare(x.Name, y.Name, StringComparison.Ordinal))
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes elements in this order: input formats, output formats, output groups, users, groups.
    ''' Loading selects each kind by element name, so this order does not affect reading.
    ''' </summary>
    Private Shared Function PrintConfigurationToXml(cls As PrintConfiguration) As XmlDocument
        Dim xmlDoc As New XmlDocument()
        Dim rootNode As XmlDeclaration = xmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim xmlRoot As XmlElement = xmlDoc.CreateElement(CRootNode)
        ' The UI culture name is recorded for reference; loading does not read it.
        xmlRoot.SetAttribute("Culture", System.Threading.Thread.CurrentThread.CurrentUICulture.Name)
        xmlRoot.SetAttribute("Version", CVersion)
        ' DocumentElement is still Nothing here, so the declaration is simply added to the empty
        ' document and ends up ahead of the root appended next.
        xmlDoc.InsertBefore(rootNode, xmlDoc.DocumentElement)
        xmlDoc.AppendChild(xmlRoot)
        cls.InputFormats.Sort(Function(x, y) String.Compare(x.Name, y.Name, StringComparison.Ordinal))
        For Each inFormat As QuateTor.Print.InputFormat In cls.InputFormats
            Dim xmlX As XmlElement = xmlDoc.CreateElement("InputFormat")
            PropertiesFromItemInstaceToXml(inFormat, xmlDoc, xmlX)
            xmlRoot.AppendChild(xmlX)
        Next
        cls.OutputFormats.Sort(Function(x, y) String.Compare(x.Name, y.Name, StringComparison.Ordinal))
        For Each outFormat As QuateTor.Print.OutputFormat In cls.OutputFormats
            Dim xmlX As XmlElement = xmlDoc.CreateElement("OutputFormat")
            PropertiesFromItemInstaceToXml(outFormat, xmlDoc, xmlX)
            xmlRoot.AppendChild(xmlX)
        Next
        cls.OutputGroups.Sort(Function(x, y) String.Compare(x.Name, y.Name, StringComparison.Ordinal))
        For Each outGroup As QuateTor.Print.OutputGroup In cls.OutputGroups
            Dim xmlX As XmlElement = xmlDoc.CreateElement("OutputGroup")
            PropertiesFromItemInstaceToXml(outGroup, xmlDoc, xmlX)
            ' Sorting by InputFormat.Name assumes every assignment has a non-null InputFormat.
            outGroup.Assignments.Sort(Function(x, y) String.Compare(x.InputFormat.Name, y.InputFormat.Name, StringComparison.Ordinal))
            For Each io As InputOutputFormat In outGroup.Assignments
                ' Only assignments with a chosen output format are written; entries without one
                ' are left out and stay at their defaults after loading.
                If Not io.OutputFormat Is Nothing Then
                    Dim xmlXAssignment As XmlElement = xmlDoc.CreateElement("Assignment")
                    xmlXAssignment.SetAttribute("InputFormat", io.InputFormat.Guid)
                    xmlXAssignment.SetAttribute("OutputFormat", io.OutputFormat.Guid)
                    xmlX.AppendChild(xmlXAssignment)
                End If
            Next
            xmlRoot.AppendChild(xmlX)
        Next
        cls.Users.Sort(Function(x, y) String.Compare(x.Name, y.Name, StringComparison.Ordinal))
        For Each usr As QuateTor.Print.User In cls.Users
            Dim xmlU As XmlElement = xmlDoc.CreateElement("User")
            PropertiesFromItemInstaceToXml(usr, xmlDoc, xmlU)
            xmlRoot.AppendChild(xmlU)
        Next
        cls.Groups.Sort(Function(x, y) String.Compare(x.Name, y.Name, StringComparison.Ordinal))
        For Each grp As QuateTor.Print.Group In cls.Groups
            Dim xmlU As XmlElement = xmlDoc.CreateElement("Group")
            PropertiesFromItemInstaceToXml(grp, xmlDoc, xmlU)
            grp.Assignments.Sort(Function(x, y) String.Compare(x.InputFormat.Name, y.InputFormat.Name, StringComparison.Ordinal))
            For Each iof As InputInputFormat In grp.Assignments
                ' As with output groups, only entries that have an alternative input format are
                ' written.
                If Not iof.AlternativeInputFormat Is Nothing Then
                    Dim xmlXAssignment As XmlElement = xmlDoc.CreateElement("Assignment")
                    xmlXAssignment.SetAttribute("InputFormat", iof.InputFormat.Guid)
                    xmlXAssignment.SetAttribute("AlternativeInputFormat", iof.AlternativeInputFormat.Guid)
                    xmlU.AppendChild(xmlXAssignment)
                End If
            Next
            xmlRoot.AppendChild(xmlU)
        Next
        Return xmlDoc
    End Function

    ''' <summary>
    ''' Walks every writable public property that lacks IgnoreSaveAttribute and looks for a child
    ''' element with the property's name. Generic list properties collect all same-named children;
    ''' other properties read the first one. Conversion failures are swallowed, so a bad value
    ''' leaves that property at its default.
    ''' </summary>
    Private Shared Sub XmlToPropertiesFromItemInstace(itemInstace As Object, prop As XmlElement, version As String)
        For Each pi As PropertyInfo In itemInstace.GetType.GetProperties
            If pi.CanWrite AndAlso pi.GetCustomAttributes(GetType(IgnoreSaveAttribute), False).Count = 0 Then
                ' A property counts as a list only when its type both implements IList and is
                ' generic, for example List(Of String); arrays implement IList but are not generic
                ' and go to the single-value branch.
                If GetType(System.Collections.IList).IsAssignableFrom(pi.PropertyType) AndAlso pi.PropertyType.IsGenericType Then
                    'is list (List(Of))
                    Dim listType As Type = pi.PropertyType
                    ' A fresh list is built and only assigned when at least one element was read,
                    ' so an absent list leaves the object's default list in place.
                    Dim val As Object = Activator.CreateInstance(listType)
                    For Each xmlElem As XmlElement In prop.SelectNodes(pi.Name)
                        Dim tg As Type = listType.GetGenericArguments()(0)
                        Dim tv As Object = Nothing
                        ' Non-sealed, non-abstract element types are treated as nested objects and
                        ' filled recursively from the element's children; sealed types such as
                        ' String or any value type take the scalar path below.
                        If Not tg.IsSealed And Not tg.IsAbstract Then 'is complex object list
                            tv = Activator.CreateInstance(tg)
                            XmlToPropertiesFromItemInstace(tv, xmlElem, version)
                        Else
                            Dim value As String = xmlElem.InnerText
                            Dim pif As PropInfo = GetPropertyInfo(pi, value)
                            Dim infoKind As PropertyInfoEnum = pif.Info
                            If infoKind = PropertyInfoEnum.Enum Then
                                ' Save writes enums as numbers, so "2" is parsed as the member
                                ' with value 2; a member name such as "Left" is accepted too.
                                If IsNumeric(value) Then
                                    tv = [Enum].Parse(pi.PropertyType, value)
                                Else
                                    tv = CType([Enum].Parse(pi.PropertyType.UnderlyingSystemType, value), [Enum])
                                End If
                            ElseIf infoKind = PropertyInfoEnum.Password Then
                                tv = Convert.ChangeType(Crypto.Decrypt(value, "ENCRYPTION_KEY_PLACEHOLDER"), tg, CultureInfo.InvariantCulture)
                            ElseIf infoKind = PropertyInfoEnum.List Then
                                ' ListIndex is 0 when the stored text is not one of the
                                ' attribute's list entries, for example when it was saved as a
                                ' translated string.
                                If pif.ListIndex = 0 Then
                                    Dim li As Integer = ReadNodeTextAttribute(xmlElem, pi.Name, "Index", "0")
                                    ' With List {"Left", "Right"} and Index="2", the text is
                                    ' replaced by GetString("Right"), the resource string for that
                                    ' entry in the current culture.
                                    If li > 0 Then value = GetString(pif.List(li - 1), itemInstace)
                                End If
                                tv = Convert.ChangeType(value, tg, CultureInfo.InvariantCulture)
                            ElseIf infoKind = PropertyInfoEnum.Bitmap Then
                                ' The stream stays open; Bitmap reads from it for the lifetime of
                                ' the image.
                                tv = New Bitmap(New MemoryStream(Convert.FromBase64String(value)))
                            ElseIf infoKind = PropertyInfoEnum.Ignore OrElse infoKind = PropertyInfoEnum.Type Then
                            Else
                                tv = ConvertToPropType(value, tg)
                            End If
                            pif = Nothing
                        End If
                        val.add(tv)
                    Next
                    Try
                        ' The list is passed through ConvertToPropType as a whole; any exception,
                        ' including a failed conversion, is discarded.
                        If val.count > 0 Then pi.SetValue(itemInstace, ConvertToPropType(val, pi.PropertyType), Nothing)
                    Catch ex As Exception
                    End Try
                Else
                    ' An absent element and an empty one both give "", and the check below then
                    ' leaves the property untouched; save writes Nothing values as empty text, so
                    ' Nothing round-trips as the default.
                    Dim value As String = ReadNodeText(prop, pi.Name)
                    Dim pif As PropInfo
                    If value.Length > 0 Then
                        Try
                            pif = GetPropertyInfo(pi, value)
                            ' Select Case compares exact values, so a property that combines
                            ' flags, such as an enum that also has a ListAttribute (1 Or 4 = 5),
                            ' falls through to Case Else.
                            Select Case pif.Info
                                Case PropertyInfoEnum.Enum
                                    If IsNumeric(value) Then
                                        pi.SetValue(itemInstace, [Enum].Parse(pi.PropertyType, value), Nothing)
                                    Else
                                        pi.SetValue(itemInstace, CType([Enum].Parse(pi.PropertyType.UnderlyingSystemType, value), [Enum]), Nothing)
                                    End If
                                Case PropertyInfoEnum.Password
                                    ' Crypto.Decrypt returns an empty string when the text is not
                                    ' valid Base64 or does not decrypt, so a damaged password
                                    ' loads as "".
                                    pi.SetValue(itemInstace, Convert.ChangeType(Crypto.Decrypt(value, "ENCRYPTION_KEY_PLACEHOLDER"), pi.PropertyType, CultureInfo.InvariantCulture), Nothing)
                                Case PropertyInfoEnum.List
                                    If pif.ListIndex = 0 Then
                                        Dim li As Integer = ReadNodeTextAttribute(prop, pi.Name, "Index", "0")
                                        If li > 0 Then value = GetString(pif.List(li - 1), itemInstace)
                                    End If
                                    pi.SetValue(itemInstace, Convert.ChangeType(value, pi.PropertyType, CultureInfo.InvariantCulture), Nothing)
                                Case PropertyInfoEnum.Bitmap
                                    Dim bytes As Byte() = Convert.FromBase64String(value)
                                    pi.SetValue(itemInstace, New Bitmap(New MemoryStream(bytes)), Nothing)
                                ' Type-valued properties are never restored from XML.
                                Case PropertyInfoEnum.Ignore, PropertyInfoEnum.Type
                                Case Else
                                    ' Covers plain values such as strings, numbers and booleans,
                                    ' converted with the invariant culture, so "1.5" parses the
                                    ' same on every machine.
                                    pi.SetValue(itemInstace, ConvertToPropType(value, pi.PropertyType), Nothing)
                            End Select
                            pif = Nothing
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Converts a value to the target type, unwrapping Nullable first; for Integer? and "5" the
    ''' base type is Integer and the result is 5. Nothing or DBNull yields Nothing for nullable
    ''' targets, while Nothing for a non-nullable target throws; both callers catch and discard that
    ''' exception.
    ''' </summary>
    Private Shared Function ConvertToPropType(value As Object, type As Type) As Object
        Dim val As Object = Nothing
        If Not type Is Nothing Then
            Dim basetype As Type = Nullable.GetUnderlyingType(type)
            Dim isnullable As Boolean = Not basetype Is Nothing
            If Not isnullable Then basetype = type
            If value Is Nothing AndAlso Not isnullable Then _
                Throw New Exception("Cant attrib null on non nullable. ")
            val = If(value Is Nothing OrElse Convert.IsDBNull(value), Nothing, Convert.ChangeType(value, basetype, CultureInfo.InvariantCulture))
        End If
        Return val
    End Function

    ''' <summary>
    ''' Values are powers of two so GetPropertyInfo can combine them with Or.
    ''' </summary>
    Private Enum PropertyInfoEnum
        [Enum] = 1
        Password = 2
        List = 4
        Bitmap = 8
        Ignore = 16
        [Type] = 32
    End Enum

    Private Class PropInfo
        ''' <summary>
        ''' Starts at 0 (no special handling), which the callers' Select Case sends to the plain
        ''' conversion branch.
        ''' </summary>
        Public Property Info As PropertyInfoEnum = 0
        Public Property List As List(Of String)
        ''' <summary>
        ''' One-based position of the current value in List; 0 means not found or no value given.
        ''' </summary>
        Public Property ListIndex As Integer = 0
    End Class

    ''' <summary>
    ''' Builds the flags from the property type and its attributes. An enum or Bitmap type adds a
    ''' flag; a Type property replaces all flags so far with Type. Attributes are then checked in
    ''' declaration order: IgnoreSaveAttribute overwrites everything with Ignore and stops the scan,
    ''' while password and list attributes are added with Or.
    ''' </summary>
    Private Shared Function GetPropertyInfo(pi As PropertyInfo, value As Object) As PropInfo
        Dim pif As New PropInfo
        If pi.PropertyType.IsEnum Then pif.Info = pif.Info Or PropertyInfoEnum.[Enum]
        If pi.PropertyType Is GetType(Bitmap) Then pif.Info = pif.Info Or PropertyInfoEnum.Bitmap
        ' Assigns rather than Ors, so an earlier flag on the same property is dropped.
        If pi.PropertyType Is GetType(Type) Then pif.Info = PropertyInfoEnum.Type
        Dim cAttr() As Object = pi.GetCustomAttributes(False)
        If cAttr.Length > 0 Then
            For i = 0 To cAttr.Length - 1
                Select Case True
                    Case TypeOf cAttr(i) Is IgnoreSaveAttribute
                        pif.Info = PropertyInfoEnum.Ignore
                        Exit For
                    Case TypeOf cAttr(i) Is System.ComponentModel.PasswordPropertyTextAttribute
                        pif.Info = pif.Info Or PropertyInfoEnum.Password
                    Case TypeOf cAttr(i) Is ListAttribute
                        pif.Info = pif.Info Or PropertyInfoEnum.List
                        pif.List = DirectCast(cAttr(i), ListAttribute).Values
                        If Not value Is Nothing Then
                            ' IndexOf returns -1 when the text is absent, which the +1 turns into
                            ' 0; "Right" in {"Left", "Right"} gives 2.
                            pif.ListIndex = pif.List.IndexOf(Convert.ToString(value, CultureInfo.InvariantCulture)) + 1
                        End If
                End Select
            Next
        End If
        Return pif
    End Function

    ''' <summary>
    ''' Looks up a resource string named by a list entry in the "&lt;assembly name&gt;.Language"
    ''' resources of the item's assembly. If those resources cannot be loaded, or the name has no
    ''' entry, the name itself is returned; only a Nothing name yields Nothing.
    ''' </summary>
    Private Shared Function GetString(name As String, cls As Object) As String
        Dim s As String = Nothing
        If Not name Is Nothing Then
            Dim resMan As ResourceManager
            Try
                Dim asm As Assembly = cls.GetType.Assembly
                resMan = New ResourceManager($"{asm.GetName.Name}.Language", asm)
                ' Loading the resource set for the current culture (falling back to parent
                ' cultures) first makes a missing resource file throw here, so the catch can fall
                ' back to the plain name.
                resMan.GetResourceSet(CultureInfo.CurrentCulture, True, True)
            Catch ex As Exception
                resMan = Nothing
            End Try
            If Not resMan Is Nothing Then s = resMan.GetString(name)
            If s Is Nothing Then s = name
        End If
        Return s
    End Function

    ''' <summary>
    ''' Writes one child element per readable public property that lacks IgnoreSaveAttribute, in the
    ''' order reflection returns the properties. Nothing becomes an element with empty text. Other
    ''' values are encoded according to GetPropertyInfo, the reverse of
    ''' XmlToPropertiesFromItemInstace.
    ''' </summary>
    Private Shared Sub PropertiesFromItemInstaceToXml(itemInstace As Object, xmlDoc As XmlDocument, parentNode As XmlElement)
        For Each pi As PropertyInfo In itemInstace.GetType.GetProperties
            If pi.CanRead Then
                Dim save As Boolean = True
                If pi.GetCustomAttributes(GetType(IgnoreSaveAttribute), False).Count = 0 Then
                    Dim xmlT As XmlElement = xmlDoc.CreateElement(pi.Name)
                    Dim value As Object = pi.GetValue(itemInstace, Nothing)
                    If value Is Nothing Then
                        xmlT.AppendChild(xmlDoc.CreateTextNode(""))
                    Else
                        Dim pif As PropInfo = GetPropertyInfo(pi, value)
                        Select Case pif.Info
                            Case PropertyInfoEnum.Enum
                                ' CLng stores the enum's numeric value, so renaming a member keeps
                                ' saved files readable while renumbering it does not.
                                xmlT.AppendChild(xmlDoc.CreateTextNode(Convert.ToString(CLng(value), CultureInfo.InvariantCulture)))
                            Case PropertyInfoEnum.Password
                                value = Crypto.Encrypt(CType(value, String), "ENCRYPTION_KEY_PLACEHOLDER")
                                xmlT.AppendChild(xmlDoc.CreateTextNode(Convert.ToString(value, CultureInfo.InvariantCulture)))
                            Case PropertyInfoEnum.List
                                Dim valueString As String = Convert.ToString(value, CultureInfo.InvariantCulture)
                                xmlT.AppendChild(xmlDoc.CreateTextNode(valueString))
                                ' When the value is one of the list entries, its one-based
                                ' position is stored directly.
                                If pif.ListIndex > 0 Then
                                    xmlT.SetAttribute("Index", pif.ListIndex.ToString)
                                Else
                                    ' Otherwise the value may be a localized string, so each entry
                                    ' is translated with GetString and compared; the first match's
                                    ' position becomes the Index, and with no match no Index is
                                    ' written.
                                    For Each s As String In pif.List
                                        If GetString(s, itemInstace) = valueString Then
                                            xmlT.SetAttribute("Index", (pif.List.IndexOf(s) + 1).ToString)
                                            Exit For
                                        End If
                                    Next
                                End If
                            Case PropertyInfoEnum.Bitmap
                                Dim img As Bitmap = DirectCast(value, Bitmap)
                                ' The Bitmap type converter produces the image bytes that loading
                                ' later decodes through a MemoryStream.
                                Dim tc As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(GetType(Bitmap))
                                xmlT.AppendChild(xmlDoc.CreateTextNode(Convert.ToBase64String(DirectCast(tc.ConvertTo(img, GetType(Byte())), Byte()))))
                            Case PropertyInfoEnum.Ignore
                                save = False
                            Case Else
                                xmlT.AppendChild(xmlDoc.CreateTextNode(Convert.ToString(value, CultureInfo.InvariantCulture)))
                        End Select
                        pif = Nothing
                    End If

                    ' Only an Ignore result clears the flag.
                    If save Then
                        parentNode.AppendChild(xmlT)
                    End If
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the inner text of the first matching child, or defaultValue when the child is
    ''' missing or its text is empty.
    ''' </summary>
    Private Shared Function ReadNodeText(node As XmlNode, nodeName As String, Optional defaultValue As String = "") As String
        Dim xmlSingle As XmlElement = node.SelectSingleNode(nodeName)
        ReadNodeText = ""
        If Not xmlSingle Is Nothing Then ReadNodeText = xmlSingle.InnerText
        If ReadNodeText.Length = 0 Then ReadNodeText = defaultValue
    End Function

    ''' <summary>
    ''' GetAttribute gives an empty string for a missing attribute, so missing and empty both fall
    ''' back to defaultValue.
    ''' </summary>
    Private Shared Function ReadNodeAttribute(node As XmlElement, attributeName As String, Optional defaultValue As String = "") As String
        ReadNodeAttribute = defaultValue
        If node.GetAttribute(attributeName).Length > 0 Then
            ReadNodeAttribute = node.GetAttribute(attributeName)
        End If
        If ReadNodeAttribute.Length = 0 Then ReadNodeAttribute = defaultValue
    End Function

    ''' <summary>
    ''' Reads an attribute from the first child with the given name; a missing child, empty
    ''' attribute or any exception gives defaultValue.
    ''' </summary>
    Private Shared Function ReadNodeTextAttribute(xmlAction As XmlElement, name As String, attribute As String,
                                                  Optional defaultValue As String = "") As String
        Try
            Dim xmlNr = CType(xmlAction.SelectSingleNode(name), XmlElement)
            If xmlNr Is Nothing Then Return defaultValue
            Dim ff As String = xmlNr.GetAttribute(attribute)
            If ff Is Nothing OrElse ff.Length = 0 Then ff = defaultValue
            Return ff
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    ''' <summary>
    ''' Encrypts and decrypts password properties for the XML file, returning Base64 text.
    ''' </summary>
    Private Class Crypto
        ''' <summary>
        ''' One shared AES instance is used for all calls; each method sets its Key and Mode before
        ''' creating a transform, so the settings do not depend on earlier calls.
        ''' </summary>
        Private Shared ReadOnly Aes As AesCryptoServiceProvider = New AesCryptoServiceProvider()
        Private Shared ReadOnly Md5 As New MD5CryptoServiceProvider()
        ''' <summary>
        ''' MD5 yields 16 bytes, which sets a 128-bit AES key.
        ''' </summary>
        Private Shared Function Md5Hash(ByVal value As String) As Byte()
            Return Md5.ComputeHash(Encoding.ASCII.GetBytes(value))
        End Function
        Public Shared Function Encrypt(ByVal stringToEncrypt As String, ByVal key As String) As String
            Aes.Key = Md5Hash(key)
            ' ECB uses no IV, so the same text and key always produce the same ciphertext, which
            ' lets Decrypt work without stored extra data.
            Aes.Mode = CipherMode.ECB
            Dim encr = Encoding.UTF8.GetBytes(stringToEncrypt)
            ' The UTF-8 bytes are padded with the provider's default padding and returned as
            ' Base64.
            Return Convert.ToBase64String(Aes.CreateEncryptor().TransformFinalBlock(encr, 0, encr.Length))
        End Function
        Public Shared Function Decrypt(ByVal encryptedString As String, ByVal key As String) As String
            Try
                Aes.Key = Md5Hash(key)
                Aes.Mode = CipherMode.ECB
                Dim encr = Convert.FromBase64String(encryptedString)
                Return Encoding.UTF8.GetString(Aes.CreateDecryptor().TransformFinalBlock(encr, 0, encr.Length))
            Catch ex As Exception
                ' Any Base64, key or padding failure is turned into an empty string instead of an
                ' exception.
                Return String.Empty
            End Try
        End Function
    End Class

End Class
