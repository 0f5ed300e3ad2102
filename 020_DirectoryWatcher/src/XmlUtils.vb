' Saves a WatcherServiceConfiguration's list of WatcherService objects to an XML file and loads it
' back, using reflection instead of per-type code. LoadXml expands environment variables in the
' path, loads the document, finds the DirectoryWatcher root and rebuilds the service list from its
' WatcherService elements. SaveXml builds a document with a declaration and a root carrying
' Culture and Version, then writes one WatcherService element per service; both directions sort
' the list by name. Each property becomes a child element named after the property, and generic
' lists repeat that element once per item. Password-marked values are stored as AES ciphertext in
' Base64, ListAttribute values as text plus a 1-based Index attribute, and enums as their number.
Imports System.Security.Cryptography
Imports System.Xml
Imports System.Reflection
Imports System.ComponentModel
Imports System.Threading

Public Class XmlUtils

    Const CRootNode As String = "DirectoryWatcher"
    Const CVersion As String = "1"
    ''' <summary>
    ''' Every password property goes through this key: its MD5 hash becomes the AES key, so stored
    ''' passwords can only be read back with the same constant.
    ''' </summary>
    Const CCryptoKey As String = "<encryption-key>"

    ''' <summary>
    ''' These are bit values that GetPropertyInfo combines with Or, but every Select Case matches
    ''' single values, so a combined result such as Enum Or Password (3) takes the Case Else path.
    ''' </summary>
    Private Enum PropertyInfoEnum
        [Enum] = 1
        Password = 2
        List = 4
        Bitmap = 8
        Ignore = 16
        Type = 32
    End Enum

    ''' <summary>
    ''' Result of GetPropertyInfo: the flags, the value list taken from a ListAttribute, and the
    ''' 1-based position of the current value in that list (0 when it is absent).
    ''' </summary>
    Private Class PropInfo
        Public Property Info() As PropertyInfoEnum = 0
        Public Property List() As List(Of String)
        Public Property ListIndex() As Integer = 0
    End Class
    ''' <summary>
    ''' The Aes and Md5 instances are shared, so each call sets Key and Mode again before it builds
    ''' its transform.
    ''' </summary>
    Private Class Crypto
        Private Shared ReadOnly Aes As New AesCryptoServiceProvider
        Private Shared ReadOnly Md5 As New MD5CryptoServiceProvider

        Private Shared Function Md5Hash(value As String) As Byte()
            ' ASCII bytes go in and 16 bytes come out, which makes the AES key 128 bits.
            Return Md5.ComputeHash(System.Text.Encoding.ASCII.GetBytes(value))
        End Function

        Shared Function Encrypt(stringToEncrypt As String, key As String) As String
            Aes.Key = Md5Hash(key)
            ' ECB uses no IV, so the same plaintext and key always give the same Base64 text.
            Aes.Mode = CipherMode.ECB

            Dim buffer As Byte() = Text.Encoding.UTF8.GetBytes(stringToEncrypt)
            ' With the default PKCS7 padding, a 5-byte UTF-8 password pads to one 16-byte block
            ' and encodes to 24 Base64 characters.
            Return Convert.ToBase64String(Aes.CreateEncryptor().TransformFinalBlock(buffer, 0, buffer.Length))
        End Function

        Shared Function Decrypt(encryptedString As String, key As String) As String
            Try
                Aes.Key = Md5Hash(key)
                Aes.Mode = CipherMode.ECB

                Dim buffer As Byte() = Convert.FromBase64String(encryptedString)
                Return Text.Encoding.UTF8.GetString(Aes.CreateDecryptor().TransformFinalBlock(buffer, 0, buffer.Length))
            Catch ex As Exception
                ' Any failure, such as bad Base64 or a padding error from a different key, yields
                ' an empty string instead of an exception.
                Return String.Empty
            End Try
        End Function
    End Class

    Public Shared Sub LoadXml(file As String, wsc As WatcherServiceConfiguration)
        Try
            Dim xdoc As New Xml.XmlDocument
            file = Environment.ExpandEnvironmentVariables(file)
            xdoc.Load(file)
            ' The Boolean result is not checked, so a file without a DirectoryWatcher root leaves
            ' wsc unchanged and raises no error.
            XmlToDirectoryWatcherList(xdoc, wsc)
        Catch ex As Exception
            ' Every failure, including a missing file or malformed XML, is rethrown with the
            ' localized message and the original as InnerException.
            Throw New Exception(My.Resources.Language.Msg_ErrorLoadXml, ex)
        End Try
    End Sub

    Public Shared Sub SaveXml(file As String, wsc As WatcherServiceConfiguration)
        Try
            DirectoryWatcherListToXml(wsc).Save(file)
        Catch ex As Exception
            Throw New Exception(My.Resources.Language.Msg_ErrorCreateXml, ex)
        End Try
    End Sub

    Private Shared Function XmlToDirectoryWatcherList(xmlDoc As XmlDocument, wsc As WatcherServiceConfiguration) As Boolean
        Dim xNode As XmlNodeList
        Dim xElemRoot As XmlElement
        Dim version As String
        Try
            ' Only the first root element found is used.
            xNode = xmlDoc.SelectNodes(CRootNode)
            If xNode.Count > 0 Then
                xElemRoot = xNode.Item(0)
                ' A missing or empty Version attribute falls back to CVersion.
                version = ReadNodeAttribute(xElemRoot, "Version", CVersion)
            Else
                Return False
            End If
            xNode = Nothing
        Catch ex As Exception
            Return False
        End Try

        ' Clearing happens only after the root was found, so an early return keeps the existing
        ' services.
        wsc.Services.Clear()
        For Each node As XmlElement In xElemRoot.SelectNodes("WatcherService")
            Dim item As New WatcherService
            XmlToPropertiesFromItemInstace(item, node, version)
            wsc.Services.Add(item)
        Next
        ' An ordinal compare orders by character code, so "Beta" sorts before "alpha".
        wsc.Services.Sort(Function(x, y) String.Compare(x.Name, y.Name, StringComparison.Ordinal))
        Return True
    End Function

    Private Shared Function DirectoryWatcherListToXml(wsc As WatcherServiceConfiguration) As XmlDocument
        Dim xDoc As New XmlDocument
        Dim xmlDeclaration As XmlDeclaration = xDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim xRoot = xDoc.CreateElement(CRootNode)
        ' The Culture attribute is written for information only; XmlToDirectoryWatcherList does
        ' not read it.
        xRoot.SetAttribute("Culture", Thread.CurrentThread.CurrentUICulture.Name)
        xRoot.SetAttribute("Version", CVersion)
        ' DocumentElement is still Nothing here, so the declaration becomes the first child and
        ' the root is appended after it.
        xDoc.InsertBefore(xmlDeclaration, xDoc.DocumentElement)
        xDoc.AppendChild(xRoot)
        ' Sorting happens in place, so saving also reorders the caller's list.
        wsc.Services.Sort(Function(x, y) String.Compare(x.Name, y.Name, StringComparison.Ordinal))
        For Each item As WatcherService In wsc.Services
            Dim record As XmlElement = xDoc.CreateElement("WatcherService")
            PropertiesFromItemInstaceToXml(item, xDoc, record)
            xRoot.AppendChild(record)
        Next
        Return xDoc
    End Function

    Private Shared Sub XmlToPropertiesFromItemInstace(itemInstace As Object, prop As XmlElement, version As String)
        'Read all property to item
        For Each pi As PropertyInfo In itemInstace.GetType.GetProperties
            ' Only writable properties without IgnoreSaveAttribute are read; anything absent from
            ' the XML keeps the value the new instance already has.
            If pi.CanWrite AndAlso pi.GetCustomAttributes(GetType(IgnoreSaveAttribute), False).Count = 0 Then
                If GetType(IList).IsAssignableFrom(pi.PropertyType) AndAlso pi.PropertyType.IsGenericType Then
                    Dim listT As Type = pi.PropertyType
                    ' A fresh list is built from the elements and assigned only when at least one
                    ' item was read, so the list type needs a parameterless constructor.
                    Dim oList = Activator.CreateInstance(listT)
                    For Each xNode As XmlElement In prop.SelectNodes(pi.Name)
                        Dim type As Type = listT.GetGenericArguments()(0)
                        Dim value As Object = Nothing
                        ' String, enums and value types are sealed, so they take the text path;
                        ' other classes are read recursively as nested objects.
                        If (Not type.IsSealed And Not type.IsAbstract) Then
                            value = Activator.CreateInstance(type)
                            XmlToPropertiesFromItemInstace(value, xNode, version)
                        Else
                            Dim strValue As String = xNode.InnerText
                            ' Attributes come from the list property itself, so a Password or List
                            ' attribute on it applies to every item.
                            Dim pInfo = GetPropertyInfo(pi, strValue, type)
                            Select Case pInfo.Info
                                Case PropertyInfoEnum.Enum
                                    ' Numeric text such as "2" is parsed as the underlying value,
                                    ' while other text is parsed as a member name.
                                    If (IsNumeric(strValue)) Then
                                        value = [Enum].Parse(type, strValue)
                                    Else
                                        value = CType([Enum].Parse(type.UnderlyingSystemType, strValue), [Enum])
                                    End If
                                Case PropertyInfoEnum.Password
                                    value = Convert.ChangeType(Crypto.Decrypt(strValue, CCryptoKey), type, System.Globalization.CultureInfo.InvariantCulture)
                                Case PropertyInfoEnum.List
                                    If pInfo.ListIndex = 0 Then
                                        ' When the stored text is not one of the raw list values,
                                        ' the 1-based Index selects the entry, which GetString
                                        ' then localizes.
                                        Dim i As Integer = ReadNodeTextAttribute(xNode, pi.Name, "Index", "0")
                                        If i > 0 Then
                                            strValue = GetString(pInfo.List(i - 1), itemInstace)
                                        End If
                                    End If
                                    value = Convert.ChangeType(strValue, type, System.Globalization.CultureInfo.InvariantCulture)
                                ' These kinds produce no value; in a list, Nothing is still added
                                ' as an item.
                                Case PropertyInfoEnum.Bitmap, PropertyInfoEnum.Ignore, PropertyInfoEnum.Type
                                Case Else
                                    value = ConvertToPropType(strValue, type)
                            End Select
                            pInfo = Nothing
                        End If

                        oList.add(value)
                    Next

                    'Parse over values/attrib
                    Try
                        If (oList.count > 0) Then
                            ' oList already has the property's type, so ChangeType returns it as
                            ' it is.
                            pi.SetValue(itemInstace, ConvertToPropType(oList, pi.PropertyType), Nothing)
                        End If
                    Catch ex As Exception
                        'ignore item if value cant put into list
                    End Try
                Else
                    ' A missing or empty element gives "", so the property is left untouched.
                    Dim strValue As String = ReadNodeText(prop, pi.Name)
                    If (strValue.Length > 0) Then
                        Try
                            Dim pInfo = GetPropertyInfo(pi, strValue)
                            Select Case pInfo.Info
                                Case PropertyInfoEnum.Enum
                                    If (IsNumeric(strValue)) Then
                                        pi.SetValue(itemInstace, [Enum].Parse(pi.PropertyType, strValue))
                                    Else
                                        pi.SetValue(itemInstace, CType([Enum].Parse(pi.PropertyType.UnderlyingSystemType, strValue), [Enum]))
                                    End If
                                Case PropertyInfoEnum.Password
                                    pi.SetValue(itemInstace, Convert.ChangeType(Crypto.Decrypt(strValue, CCryptoKey), pi.PropertyType, System.Globalization.CultureInfo.InvariantCulture))
                                Case PropertyInfoEnum.List
                                    ' ListIndex above 0 means the text is itself a raw list value
                                    ' and is used directly. For example, with Values
                                    ' {"Daily","Weekly"}, the text "Hebdomadaire" with Index "2"
                                    ' becomes GetString("Weekly").
                                    If pInfo.ListIndex = 0 Then
                                        ' Non-numeric or out-of-range Index values throw and fall
                                        ' into the Catch, which skips the property.
                                        Dim i As Integer = ReadNodeTextAttribute(prop, pi.Name, "Index", "0")
                                        If i > 0 Then
                                            strValue = GetString(pInfo.List(i - 1), itemInstace)
                                        End If
                                    End If
                                    pi.SetValue(itemInstace, Convert.ChangeType(strValue, pi.PropertyType, System.Globalization.CultureInfo.InvariantCulture))
                                Case PropertyInfoEnum.Bitmap, PropertyInfoEnum.Ignore, PropertyInfoEnum.Type
                                Case Else
                                    ' Unmarked properties go through ConvertToPropType, so "1.5"
                                    ' becomes Double 1.5 under the invariant culture whatever the
                                    ' machine's culture is.
                                    pi.SetValue(itemInstace, ConvertToPropType(strValue, pi.PropertyType), Nothing)
                            End Select
                            pInfo = Nothing
                        Catch ex As Exception
                            'ignore item if value cant put into list
                        End Try
                    End If
                End If
            End If
        Next
    End Sub

    Private Shared Function ConvertToPropType(value As Object, type As Type) As Object
        'http://stackoverflow.com/questions/928810/how-to-change-propertyinfo-generically-with-setvalue
        Dim result As Object = Nothing
        If type IsNot Nothing Then
            ' For Integer? this gives Integer; for a non-nullable type it gives Nothing and the
            ' type itself is used.
            Dim nullableType As Type = Nullable.GetUnderlyingType(type)
            Dim isNullable As Boolean = False
            If nullableType IsNot Nothing Then
                isNullable = True
            Else
                nullableType = type
            End If
            If value Is Nothing AndAlso Not isNullable Then
                ' Nothing is accepted only for nullable targets, where it stays Nothing.
                Throw New Exception("Cant attrib null on non nullable. ")
            End If
            ' DBNull is also mapped to Nothing.
            result = If(value Is Nothing OrElse Convert.IsDBNull(value), Nothing, Convert.ChangeType(value, nullableType, System.Globalization.CultureInfo.InvariantCulture))
        End If
        Return result
    End Function

    ''' <summary>
    ''' propType overrides the property's own type; list reads pass the element type here.
    ''' </summary>
    Private Shared Function GetPropertyInfo(pi As PropertyInfo, value As Object, Optional propType As Type = Nothing) As PropInfo
        Dim info As New PropInfo
        If propType Is Nothing Then
            propType = pi.PropertyType
        End If
        If propType.IsEnum Then
            info.Info = info.Info Or PropertyInfoEnum.Enum
        End If
        If propType Is GetType(Type) Then
            ' Assignment rather than Or: a Type-typed property is reduced to the Type flag alone.
            info.Info = PropertyInfoEnum.Type
        End If


        Dim cs = pi.GetCustomAttributes(False)
        If cs.Length > 0 Then
            For i As Integer = 0 To cs.Length - 1
                Select Case True
                    ' IgnoreSave replaces all flags and stops the scan, so attributes after it are
                    ' not looked at.
                    Case TypeOf cs(i) Is IgnoreSaveAttribute
                        info.Info = PropertyInfoEnum.Ignore
                        Exit For
                    Case TypeOf cs(i) Is PasswordPropertyTextAttribute
                        info.Info = info.Info Or PropertyInfoEnum.Password
                    Case TypeOf cs(i) Is ListAttribute
                        info.Info = info.Info Or PropertyInfoEnum.List
                        info.List = CType(cs(i), ListAttribute).Values
                        If value IsNot Nothing Then
                            ' IndexOf gives -1 when the value is absent, so +1 makes 0 mean not
                            ' found; with Values {"A","B"} and value "B" the result is 2.
                            info.ListIndex = info.List.IndexOf(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)) + 1
                        End If
                End Select
            Next
        End If
        Return info
    End Function

    Private Shared Function GetString(ByVal name As String, cls As Object) As String
        Dim str As String = Nothing
        If (name IsNot Nothing) Then
            Dim _rm As Resources.ResourceManager
            Try
                Dim asm As Reflection.Assembly = cls.GetType().Assembly
                ' The resources are looked up under "<assembly name>.Language" in the assembly
                ' that defines the item's type.
                _rm = New Resources.ResourceManager(asm.GetName().Name + ".Language", asm)
                ' Loading the set up front makes a missing resource file throw here, which leaves
                ' _rm Nothing.
                _rm.GetResourceSet(System.Globalization.CultureInfo.CurrentCulture, True, True)
            Catch ex As Exception
                _rm = Nothing
            End Try
            If Not _rm Is Nothing Then
                str = _rm.GetString(name)
            End If
            If str Is Nothing Then
                ' Without a matching resource, the key itself is returned; a Nothing key returns
                ' Nothing.
                str = name
            End If
        End If

        Return str
    End Function

    Private Shared Sub PropertiesFromItemInstaceToXml(itemInstace As Object, xmlDoc As XmlDocument, parentNode As XmlElement)
        For Each pi As PropertyInfo In itemInstace.GetType.GetProperties

            ' Read-only properties are written too, although loading skips them because it
            ' requires CanWrite.
            If pi.CanRead Then
                Dim save As Boolean = True
                If pi.GetCustomAttributes(GetType(IgnoreSaveAttribute), False).Count = 0 Then
                    Dim xProp As XmlElement = xmlDoc.CreateElement(pi.Name)
                    Dim value As Object = pi.GetValue(itemInstace, Nothing)
                    If GetType(IList).IsAssignableFrom(pi.PropertyType) AndAlso pi.PropertyType.IsGenericType Then
                        'One element per item (none for Nothing), as XmlToPropertiesFromItemInstace reads them
                        save = False
                        Dim type As Type = pi.PropertyType.GetGenericArguments()(0)
                        ' A Nothing list is treated as empty and writes no elements.
                        For Each item As Object In If(CType(value, IList), New ArrayList)
                            Dim xItem As XmlElement = xmlDoc.CreateElement(pi.Name)
                            If (Not type.IsSealed And Not type.IsAbstract) Then
                                PropertiesFromItemInstaceToXml(item, xmlDoc, xItem)
                            Else
                                xItem.AppendChild(xmlDoc.CreateTextNode(Convert.ToString(item, Globalization.CultureInfo.InvariantCulture)))
                            End If
                            parentNode.AppendChild(xItem)
                        Next
                    ElseIf value Is Nothing Then
                        ' An empty element reads back as "" on load, so the property keeps its
                        ' default.
                        xProp.AppendChild(xmlDoc.CreateTextNode(""))
                    Else
                        Dim pInfo = GetPropertyInfo(pi, value)
                        Select Case pInfo.Info
                            Case PropertyInfoEnum.Enum
                                ' CLng writes the numeric value, for example "2", which the
                                ' loader's IsNumeric branch parses back.
                                xProp.AppendChild(xmlDoc.CreateTextNode(Convert.ToString(CLng(value), Globalization.CultureInfo.InvariantCulture)))
                            Case PropertyInfoEnum.Password
                                value = Crypto.Encrypt(value, CCryptoKey)
                                xProp.AppendChild(xmlDoc.CreateTextNode(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)))
                            Case PropertyInfoEnum.List
                                Dim valStr As String = Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
                                xProp.AppendChild(xmlDoc.CreateTextNode(valStr))
                                ' The position of the raw value goes into Index, so the loader can
                                ' recover it even if the text changes.
                                If pInfo.ListIndex > 0 Then
                                    xProp.SetAttribute("Index", pInfo.ListIndex.ToString)
                                Else
                                    'Should newer happen, but can happen if list is changed
                                    For Each val As String In pInfo.List
                                        ' The value is compared with each entry's localized
                                        ' string, and the first match's 1-based position is
                                        ' stored. If nothing matches, no Index is written and the
                                        ' loader uses the text as it stands.
                                        If GetString(val, itemInstace) = valStr Then
                                            xProp.SetAttribute("Index", (pInfo.List.IndexOf(val) + 1).ToString)
                                            Exit For
                                        End If
                                    Next
                                End If
                            Case PropertyInfoEnum.Ignore
                                save = False
                            ' Bitmap values write no text, but the empty element is still
                            ' appended.
                            Case PropertyInfoEnum.Bitmap

                            Case Else
                                ' Invariant formatting writes Double 1.5 as "1.5" and Boolean as
                                ' "True", which ConvertToPropType parses back.
                                xProp.AppendChild(xmlDoc.CreateTextNode(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)))
                        End Select
                        pInfo = Nothing
                    End If
                    If save Then
                        parentNode.AppendChild(xProp)
                    End If
                End If
            End If
        Next
    End Sub

    Private Shared Function ReadNodeText(node As XmlNode, nodeName As String, Optional defaultValue As String = "") As String
        ' nodeName is evaluated as an XPath relative to node, so it finds a direct child with that
        ' name.
        Dim xProp As XmlElement = node.SelectSingleNode(nodeName)
        Dim tmp As String = ""
        If xProp IsNot Nothing Then
            tmp = xProp.InnerText
        End If
        If tmp.Length = 0 Then
            tmp = defaultValue
        End If
        Return tmp
    End Function

    Private Shared Function ReadNodeAttribute(node As XmlElement, attributeName As String, Optional defaultValue As String = "") As String
        Dim tmp As String = defaultValue
        ' GetAttribute returns "" for a missing attribute, so missing and empty both give the
        ' default.
        If node.GetAttribute(attributeName).Length > 0 Then
            tmp = node.GetAttribute(attributeName)
        End If
        If tmp.Length = 0 Then
            tmp = defaultValue
        End If
        Return tmp
    End Function

    Private Shared Function ReadNodeTextAttribute(xmlAction As XmlElement, name As String, attribute As String, Optional defaultValue As String = "") As String
        Try
            ' The attribute is read from the child element called name, not from xmlAction itself.
            Dim xProp As XmlElement = xmlAction.SelectSingleNode(name)
            If xProp Is Nothing Then
                Return defaultValue
            End If
            Dim tmp As String = xProp.GetAttribute(attribute)
            If tmp Is Nothing OrElse tmp.Length = 0 Then
                tmp = defaultValue
            End If
            Return tmp
        Catch ex As Exception
            ' Any failure, such as a name that is not valid XPath, returns the default instead of
            ' throwing.
            Return defaultValue
        End Try
    End Function

End Class
