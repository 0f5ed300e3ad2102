' Converts the job list's data between XML strings and objects: lists of Column, Connectiontype
' and PropertyToColumn items, and a single Job with its Parameter list. Each public reader parses
' the text and finds the "JobList" root. It then builds one object per matching child element and
' fills it through the reflection-based XmlToPropertiesFromItemInstace. Each public writer builds
' a document with the same root and "Version" attribute and fills it through
' PropertiesFromItemInstaceToXml. The reader and writer share one element layout: one child
' element per public property, named after the property, and one repeated element per collection
' item.
Imports System.Xml
Imports System.IO
Imports System.Text
Imports System.Drawing
Imports System.ComponentModel
Imports System.Reflection
Imports System.Globalization
Imports System.Collections.ObjectModel

''' <summary>
''' Shared helpers only; the class keeps no state between calls.
''' </summary>
Friend Class XmlUtils

    ''' <summary>
    ''' Root element name that every writer creates and every reader requires; a document with
    ''' another root is rejected.
    ''' </summary>
    Private Const CRootNode As String = "JobList"
	''' <summary>
	''' Version written into each document's root; readers fall back to "1" when the attribute is
	''' absent or empty.
	''' </summary>
	Private Const CVersion As String = "1"

#Region " XmlToColumns "

	''' <summary>
	''' Appends one Column per "Column" element to the caller's list without clearing it, then sorts
	''' the whole list by Order. Returns False when the root is missing, including after a parse
	''' error, because the document then stays empty.
	''' </summary>
	Public Shared Function XmlToColumns(xml As String, ByRef columns As List(Of Column)) As Boolean
		Dim doc As New XmlDocument
		Try
			' On failure only a message is shown; the empty document then yields no root node
			' below, so the method returns False.
			doc.LoadXml(xml)
		Catch ex As Exception
			MsgBox(My.Resources.Language.Msg_ErrorCreateXml & " (Job)" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
		End Try

		Dim version As String
		Dim root As XmlElement
		Try
			' The XPath is relative to the document node, so it matches only a root element named
			' "JobList".
			Dim nodes As XmlNodeList = doc.SelectNodes(CRootNode)
			If (nodes.Count > 0) Then
				root = DirectCast(nodes.Item(0), XmlElement)
				' The version is passed down to every property reader.
				version = ReadNodeAttribute(root, "Version", "1")
			Else
				Return False
			End If
			nodes = Nothing
		Catch ex As Exception
			Return False
		End Try

		' spalten
		For Each prop As XmlElement In root.SelectNodes("Column")
			Dim newObj As New Column
			' Each "Column" element's child elements set the matching writable properties of the
			' new Column.
			XmlToPropertiesFromItemInstace(newObj, prop, version)
			columns.Add(newObj)
		Next

		' Sorting after loading restores the stored sequence; for example, Order values 2, 0, 1
		' come back as 0, 1, 2 whatever their order in the file.
		columns.Sort(Function(x As Column, y As Column) x.Order.CompareTo(y.Order))

		Return True

	End Function

	''' <summary>
	''' Writes the columns in list order with their current Order values; unlike
	''' ConnectiontypesToXml, it does not renumber Order.
	''' </summary>
	Public Shared Function ColumnsToXml(columns As List(Of Column)) As String

		' create an new xml dokument
		Dim doc As New XmlDocument
		Dim xmlDeclaration As XmlDeclaration = doc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
		Dim root As XmlElement = doc.CreateElement(CRootNode)
		' The current UI culture name is recorded on the root; none of the readers here use it.
		root.SetAttribute("Culture", System.Threading.Thread.CurrentThread.CurrentUICulture.Name)
		root.SetAttribute("Version", CVersion)
		' The declaration is placed before the root element that is appended next.
		doc.InsertBefore(xmlDeclaration, doc.DocumentElement)
		doc.AppendChild(root)

        Dim element As XmlElement

        ' store columns
        For Each column As Column In columns
			element = doc.CreateElement("Column")
			PropertiesFromItemInstaceToXml(column, doc, element)
			root.AppendChild(element)
		Next

		' InnerXml returns the whole document, declaration included, as one string with no added
		' indentation.
		Return doc.InnerXml
	End Function
#End Region

#Region " XmlToConnectiontypes "

    ''' <summary>
    ''' Same flow as XmlToColumns, with one extra step: each Connectiontype also collects its
    ''' "JobGuid" children. Returns False when no "JobList" root is found.
    ''' </summary>
    Public Shared Function XmlToConnectiontypes(xml As String, ByRef connectiontypes As List(Of Connectiontype)) As Boolean
		Dim doc As New XmlDocument
		Try
			doc.LoadXml(xml)
		Catch ex As Exception
			MsgBox(My.Resources.Language.Msg_ErrorCreateXml & " (Connectiontypes)" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
		End Try

		Dim version As String
		Dim root As XmlElement
		Try
			Dim nodes As XmlNodeList = doc.SelectNodes(CRootNode)
			If (nodes.Count > 0) Then
				root = DirectCast(nodes.Item(0), XmlElement)
				version = ReadNodeAttribute(root, "Version", "1")
			Else
				Return False
			End If
			nodes = Nothing
		Catch ex As Exception
			Return False
		End Try

		' connectiontypes
		For Each prop As XmlElement In root.SelectNodes("Connectiontype")
			Dim newObj As New Connectiontype
			XmlToPropertiesFromItemInstace(newObj, prop, version)

			' JobGuid elements are read here because the JobGuids list is filled directly on the
			' existing instance.
			For Each prop2 As XmlElement In prop.SelectNodes("JobGuid")
				Dim jobGuid As String = prop2.InnerText
				' A GUID is kept only if a job with that Guid, compared ignoring case, already
				' exists in JobList.Jobs, so the jobs must be loaded before this method is called.
				' Empty GUIDs and GUIDs of unknown jobs are dropped.
				If Not String.IsNullOrEmpty(jobGuid) AndAlso (From job As Job In JobList.Jobs Where job.Guid.Equals(jobGuid, StringComparison.OrdinalIgnoreCase)).Count > 0 Then
					newObj.JobGuids.Add(jobGuid)
				End If
			Next

			connectiontypes.Add(newObj)
		Next

		' Orders the list by the Order values that ConnectiontypesToXml renumbered on save.
		connectiontypes.Sort(Function(x As Connectiontype, y As Connectiontype) x.Order.CompareTo(y.Order))

		Return True

	End Function

	''' <summary>
	''' Saves named connection types with their job GUIDs and first overwrites every item's Order
	''' with its list position. The caller's objects are therefore modified.
	''' </summary>
	Public Shared Function ConnectiontypesToXml(connectiontypes As List(Of Connectiontype)) As String

		' create an new xml dokument
		Dim doc As New XmlDocument
		Dim xmlDeclaration As XmlDeclaration = doc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
		Dim root As XmlElement = doc.CreateElement(CRootNode)
		root.SetAttribute("Culture", System.Threading.Thread.CurrentThread.CurrentUICulture.Name)
		root.SetAttribute("Version", CVersion)
		doc.InsertBefore(xmlDeclaration, doc.DocumentElement)
		doc.AppendChild(root)

		For Each connectiontype As Connectiontype In connectiontypes
			' IndexOf returns the first equal item, so an entry that appears twice gets the same
			' Order both times; for the list A, B, the Orders become 0 and 1.
			connectiontype.Order = connectiontypes.IndexOf(connectiontype)
		Next

		' store connectiontypes
		For Each connectiontype As Connectiontype In connectiontypes
			' Entries without a Name are not written, but they still took an Order above, so the
			' saved Orders can have gaps; sorting on load is unaffected.
			If Not String.IsNullOrEmpty(connectiontype.Name) Then
				Dim element As XmlElement = doc.CreateElement("Connectiontype")
				PropertiesFromItemInstaceToXml(connectiontype, doc, element)

				For Each jobGuid As String In connectiontype.JobGuids
					Dim element2 As XmlElement = doc.CreateElement("JobGuid")
					' Each GUID becomes its own JobGuid child, matching what XmlToConnectiontypes
					' reads.
					element2.InnerText = jobGuid
					element.AppendChild(element2)
				Next

				root.AppendChild(element)
			End If
		Next

		Return doc.InnerXml
	End Function

#End Region

#Region " XmlToPropertiesToColumns "

    ''' <summary>
    ''' Adds one PropertyToColumn per matching element to the caller's collection; unlike the other
    ''' readers, it keeps the file order and does not sort.
    ''' </summary>
    Public Shared Function XmlToPropertiesToColumns(xml As String, ByRef propertiesToColumns As ObservableCollection(Of PropertyToColumn)) As Boolean

        ' create an new xml dokument
        Dim doc As New XmlDocument
        Try
            doc.LoadXml(xml)
        Catch ex As Exception
            MsgBox(My.Resources.Language.Msg_ErrorCreateXml & " (PropertiesToColumns)" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
        End Try

        Dim version As String
        Dim root As XmlElement
        Try
            Dim nodes As XmlNodeList = doc.SelectNodes(CRootNode)
            If (nodes.Count > 0) Then
                root = DirectCast(nodes.Item(0), XmlElement)
                version = ReadNodeAttribute(root, "Version", "1")
            Else
                Return False
            End If
            nodes = Nothing
        Catch ex As Exception
            Return False
        End Try

        ' Propertiestocolumns
        For Each propertyToColumn As XmlElement In root.SelectNodes("PropertyToColumn")
            Dim newObj As New PropertyToColumn
            XmlToPropertiesFromItemInstace(newObj, propertyToColumn, version)
          ' Adding to an ObservableCollection raises its change notification for each item.
          propertiesToColumns.Add(newObj)
        Next

		Return True
	End Function

    ''' <summary>
    ''' Writes every mapping in collection order, with no filtering on names.
    ''' </summary>
    Public Shared Function PropertiesToColumnsToXml(propertiesToColumns As ObservableCollection(Of PropertyToColumn)) As String

        ' create an new xml dokument
        Dim doc As New XmlDocument
        Dim xmlDeclaration As XmlDeclaration = doc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim root As XmlElement = doc.CreateElement(CRootNode)
        root.SetAttribute("Culture", System.Threading.Thread.CurrentThread.CurrentUICulture.Name)
        root.SetAttribute("Version", CVersion)
        doc.InsertBefore(xmlDeclaration, doc.DocumentElement)
        doc.AppendChild(root)

        ' store properties to columns
        For Each propertyToColumn As PropertyToColumn In propertiesToColumns
            Dim element As XmlElement = doc.CreateElement("PropertyToColumn")
            PropertiesFromItemInstaceToXml(propertyToColumn, doc, element)
            root.AppendChild(element)
        Next

        Return doc.InnerXml
    End Function

#End Region

#Region " XmlToJOB "

	''' <summary>
	''' Fills an existing Job, or a new one when cls is Nothing, from the "Data" element and the
	''' "Parameter" elements. Because cls is ByRef, the caller receives the created instance.
	''' </summary>
	Public Shared Function XmlToJob(xml As String, ByRef cls As Job) As Boolean

		' create an new xml dokument
		Dim doc As New XmlDocument
		Try
			doc.LoadXml(xml)
		Catch ex As Exception
			MsgBox(My.Resources.Language.Msg_ErrorCreateXml & " (Job)" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
		End Try

		Dim version As String
		Dim root As XmlElement
		Try
			Dim nodes As XmlNodeList = doc.SelectNodes(CRootNode)
			If (nodes.Count > 0) Then
				root = DirectCast(nodes.Item(0), XmlElement)
				version = ReadNodeAttribute(root, "Version", "1")
			Else
				Return False
			End If
			nodes = Nothing
		Catch ex As Exception
			Return False
		End Try

		' create class
		If (cls Is Nothing) Then
			' Only a missing job is created; an existing job keeps any properties that the XML
			' leaves empty or omits.
			cls = New Job
		End If

		' read data
        Dim propElm As XmlElement = DirectCast(root.SelectSingleNode("Data"), XmlElement)
		If (Not propElm Is Nothing) Then
			' With no "Data" element the job's own properties stay untouched, but parameters are
			' still read.
			XmlToPropertiesFromItemInstace(cls, propElm, version)
		End If

		' read and create parameters
		cls.ParameterAutorefresh = False
		' ParameterAutorefresh is switched off before parameters are added, and this method never
		' switches it back on.
		For Each prop As XmlElement In root.SelectNodes("Parameter")
			Dim newParam As New Parameter
			XmlToPropertiesFromItemInstace(newParam, prop, version)
            ' Parameters are appended to the existing collection, which is not cleared first.
            cls.Parameters.Add(newParam)
		Next

		Return True

	End Function

	''' <summary>
	''' Writes the job's properties under "Data" and each named parameter as a "Parameter" sibling
	''' of "Data" under the root.
	''' </summary>
	Public Shared Function JobToXml(cls As Job) As String
		' create an new xml dokument
		Dim doc As New XmlDocument
        Dim xmlDeclaration As XmlDeclaration = doc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim root As XmlElement = doc.CreateElement(CRootNode)
		root.SetAttribute("Culture", System.Threading.Thread.CurrentThread.CurrentUICulture.Name)
		root.SetAttribute("Version", CVersion)
        doc.InsertBefore(xmlDeclaration, doc.DocumentElement)
        doc.AppendChild(root)

		' store data
		Dim propElm As XmlElement = doc.CreateElement("Data")
		PropertiesFromItemInstaceToXml(cls, doc, propElm)
		root.AppendChild(propElm)

        Dim propParam As XmlElement

		' store parameters
		For Each prop As Parameter In cls.Parameters
			' Unnamed parameters are skipped, so they are lost after a save and reload.
			If Not String.IsNullOrEmpty(prop.Name) Then
				propParam = doc.CreateElement("Parameter")
				PropertiesFromItemInstaceToXml(prop, doc, propParam)
				root.AppendChild(propParam)
			End If
		Next

		Return doc.InnerXml
	End Function

#End Region

#Region " Reader and Writer "

	''' <summary>
	''' Sets each writable property of itemInstace that lacks IgnoreSaveAttribute from the child
	''' element of prop with the same name. A generic IList property is rebuilt from all children of
	''' that name, recursing for complex item types. Any other property is converted from text by
	''' the kind that GetPropertyInfo reports.
	''' </summary>
	Private Shared Sub XmlToPropertiesFromItemInstace(itemInstace As Object, prop As XmlElement, version As String)
		Dim props() As PropertyInfo = itemInstace.GetType().GetProperties()
		For Each pi As PropertyInfo In props
            ' Read-only properties and properties marked IgnoreSaveAttribute are left as they are.
            If pi.CanWrite AndAlso (pi.GetCustomAttributes(GetType(IgnoreSaveAttribute), False).Count = 0) Then
				' Only generic list types take this branch; for example, a List(Of String)
				' property named Tags is built from every Tags child element.
				If GetType(IList).IsAssignableFrom(pi.PropertyType) AndAlso pi.PropertyType.IsGenericType Then
					' Collections
                    Dim constructedListType As Type = pi.PropertyType
					' The declared property type must have a public parameterless constructor, or
					' this throws out of the whole method.
					Dim collection As Object = Activator.CreateInstance(constructedListType)

                    ' Items are the repeated sibling elements that PropertiesFromItemInstaceToXml
                    ' writes, one per item, all named after the property.
                    For Each propItem As XmlElement In prop.SelectNodes(pi.Name)
                        Dim itemType As Type = constructedListType.GetGenericArguments()(0)
                        Dim itemToAdd As Object = Nothing
                        ' Value types and sealed classes such as String count as simple values;
                        ' other non-abstract classes are created and filled recursively from their
                        ' child elements.
                        If (Not itemType.IsSealed And Not itemType.IsAbstract) Then
                            itemToAdd = Activator.CreateInstance(itemType)
                            XmlToPropertiesFromItemInstace(itemToAdd, propItem, version)

                        Else
                            ' simple type
                            Dim value As String = propItem.InnerText
                            Dim info As PropInfo = GetPropertyInfo(pi, value, itemType)

                            Select Case info.Info
                                Case PropertyInfoEnum.[Enum]
                                    ' Enums are written as numbers, so numeric text is the usual
                                    ' case; an enum name in the text is also parsed.
                                    If (IsNumeric(value) = True) Then
                                        itemToAdd = [Enum].Parse(itemType, value)
                                    Else
                                        itemToAdd = CType([Enum].Parse(itemType.UnderlyingSystemType, value), [Enum])
                                    End If

                                Case PropertyInfoEnum.Password
                                    itemToAdd = Convert.ChangeType(Crypto.Decrypt(value, ""), itemType, CultureInfo.InvariantCulture)

                                Case PropertyInfoEnum.List

                                    ' Liste der Werte holen
                                    If info.ListIndex = 0 Then
                                        ' When the text is not itself one of the list values, the
                                        ' stored 1-based Index picks the list entry, and its
                                        ' localized text replaces the value.
                                        Dim iIndex As Integer = CInt(ReadNodeTextAttribute(propItem, pi.Name, "Index", "0"))
                                        If iIndex > 0 Then
                                            value = GetString(info.List.Item(iIndex - 1), itemInstace)
                                        End If
                                    End If
                                    itemToAdd = Convert.ChangeType(value, itemType, CultureInfo.InvariantCulture)

                                Case PropertyInfoEnum.Bitmap
                                    Dim bitmapBytes() As Byte = Convert.FromBase64String(value)
                                    itemToAdd = New Bitmap(New MemoryStream(bitmapBytes))

                                Case PropertyInfoEnum.Ignore

                                Case PropertyInfoEnum.Type

                                Case Else
                                    itemToAdd = ConvertToPropType(value, itemType)
                            End Select

                        End If

                        ' Kinds that produce no value (Ignore, Type, or unknown cases) add Nothing
                        ' to the collection.
                        collection.add(itemToAdd)
                    Next

                    ' assign collection to property
                    Try
                        ' An empty result leaves the property's current value in place, and
                        ' conversion or assignment errors are swallowed.
                        If (collection.count > 0) Then
                            pi.SetValue(itemInstace, ConvertToPropType(collection, pi.PropertyType), Nothing)
                        End If
                    Catch ex As Exception

                    End Try

                Else
                    ' A missing element and an empty element both give "", which leaves the
                    ' property unchanged.
                    Dim value As String = ReadNodeText(prop, pi.Name)
                    ' Nur wenn etwas vorhanden soll auch gesetzt werden
                    If (value.Length > 0) Then
                        ' set value if tag exits
                        Try
                            ' Info holds OR-ed flags but the cases match single values, so a
                            ' combination (for example an enum that also has ListAttribute, value
                            ' 5) falls through to Case Else.
                            Dim info As PropInfo = GetPropertyInfo(pi, value)
                            Select Case info.Info
                                Case PropertyInfoEnum.[Enum]
                                    If (IsNumeric(value) = True) Then
                                        pi.SetValue(itemInstace, [Enum].Parse(pi.PropertyType, value), Nothing)
                                    Else
                                        pi.SetValue(itemInstace, CType([Enum].Parse(pi.PropertyType.UnderlyingSystemType, value), [Enum]), Nothing)
                                    End If

                                Case PropertyInfoEnum.Password
                                    pi.SetValue(itemInstace, Convert.ChangeType(Crypto.Decrypt(value, ""), pi.PropertyType, CultureInfo.InvariantCulture), Nothing)

                                Case PropertyInfoEnum.List
                                    ' Liste der Werte holen
                                    If info.ListIndex = 0 Then
                                        ' Example: with list values {"Low","High"}, the text
                                        ' "Hoch" and Index="2", ListIndex is 0, so the value
                                        ' becomes GetString("High") in the current language. If
                                        ' the text is "High", it is kept as is.
                                        Dim iIndex As Integer = CInt(ReadNodeTextAttribute(prop, pi.Name, "Index", "0"))
                                        If iIndex > 0 Then
                                            value = GetString(info.List.Item(iIndex - 1), itemInstace)
                                        End If
                                    End If

                                    pi.SetValue(itemInstace, Convert.ChangeType(value, pi.PropertyType, CultureInfo.InvariantCulture), Nothing)

                                Case PropertyInfoEnum.Bitmap
                                    Dim bitmapBytes() As Byte = Convert.FromBase64String(value)
                                    Dim bit As New Bitmap(New MemoryStream(bitmapBytes))

                                    pi.SetValue(itemInstace, bit, Nothing)

                                Case PropertyInfoEnum.Ignore

                                Case PropertyInfoEnum.Type

                                Case Else
                                    ' Plain values are converted with the invariant culture, and
                                    ' nullable property types are handled by ConvertToPropType.
                                    pi.SetValue(itemInstace, ConvertToPropType(value, pi.PropertyType), Nothing)
                            End Select
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        Next
	End Sub

	''' <summary>
	''' Converts a value to the property type with the invariant culture, unwrapping Nullable(Of T)
	''' first; for example, "5" for an Integer? property becomes the Integer 5. Nothing and DBNull
	''' yield Nothing. Throws when the value is Nothing and the type is not nullable.
	''' </summary>
	Private Shared Function ConvertToPropType(value As Object, propType As Type) As Object
		Dim retVal As Object = Nothing

		If (Not (propType Is Nothing)) Then
			Dim targetType As Type = Nullable.GetUnderlyingType(propType)
			Dim isNullable As Boolean = Not (targetType Is Nothing)

			If (Not isNullable) Then
				targetType = propType
			End If

			' Reads as: throw when the value is Nothing and the type is not nullable.
			If Not (Not (value Is Nothing) OrElse isNullable) Then
				Throw New Exception("Cant attrib null on non nullable. ")
			End If

			' Convert.ChangeType throws for types without an IConvertible conversion; callers
			' catch this and leave the property unset.
			retVal = If((value Is Nothing) OrElse Convert.IsDBNull(value), Nothing, Convert.ChangeType(value, targetType, CultureInfo.InvariantCulture))
		End If

		Return retVal
	End Function

#Region " GetProperty "

	''' <summary>
	''' Bit flags describing how a property is stored; GetPropertyInfo may OR several of them
	''' together.
	''' </summary>
	Private Enum PropertyInfoEnum
		[Enum] = 1
		[Password] = 2
		List = 4
		Bitmap = 8
		Ignore = 16
        Type = 32
	End Enum

	''' <summary>
	''' The result of GetPropertyInfo: the kind flags plus, for ListAttribute properties, the
	''' allowed values and the 1-based position of the current value (0 when not found).
	''' </summary>
	Private Class PropInfo
		Public Property Info As PropertyInfoEnum = 0
		Public Property List As List(Of String)
		Public Property ListIndex As Integer = 0
	End Class

	''' <summary>
	''' Classifies a property by its type (or propType, for collection items) and by its attributes.
	''' The value is used only to locate its position in a ListAttribute list.
	''' </summary>
	Private Shared Function GetPropertyInfo(pi As PropertyInfo, value As Object, Optional propType As Type = Nothing) As PropInfo
		Dim nInfo As New PropInfo
		If (propType Is Nothing) Then propType = pi.PropertyType
		If (propType.IsEnum) Then nInfo.Info = nInfo.Info Or PropertyInfoEnum.[Enum]
		If (propType Is GetType(Bitmap)) Then nInfo.Info = nInfo.Info Or PropertyInfoEnum.Bitmap
		' A Type-typed property replaces any flags set so far instead of adding to them.
		If (propType Is GetType(Type)) Then nInfo.Info = PropertyInfoEnum.Type

		' Eigenschaften aus dem Name Attribute verarbeiten
		Dim CustomAttributes() As Object = pi.GetCustomAttributes(False)
		If CustomAttributes.Length > 0 Then
			For ai As Integer = 0 To CustomAttributes.Length - 1
				If TypeOf CustomAttributes(ai) Is IgnoreSaveAttribute Then
					' IgnoreSaveAttribute returns at once, discarding all other flags.
					nInfo.Info = PropertyInfoEnum.Ignore
					Return nInfo
				End If

				If TypeOf CustomAttributes(ai) Is PasswordPropertyTextAttribute Then
					nInfo.Info = nInfo.Info Or PropertyInfoEnum.Password
				ElseIf TypeOf CustomAttributes(ai) Is ListAttribute Then
					nInfo.Info = nInfo.Info Or PropertyInfoEnum.List
					nInfo.List = CType(CustomAttributes(ai), ListAttribute).Values
					' Example: values {"A","B","C"} with the value "B" give ListIndex 2, and "X"
					' gives 0.
					If (Not value Is Nothing) Then nInfo.ListIndex = nInfo.List.IndexOf(Convert.ToString(value, CultureInfo.InvariantCulture)) + 1
				End If
			Next
		End If

		Return nInfo
	End Function

	''' <summary>
	''' Looks up name in the "Language" resources of the assembly that defines cls's type, for the
	''' current culture. Returns name itself when there is no translation, and Nothing only when
	''' name is Nothing.
	''' </summary>
	Private Shared Function GetString(name As String, cls As Object) As String
		Dim retVal As String = Nothing

		If Not name Is Nothing Then
			Dim language As System.Resources.ResourceManager
			Try
				' http://forums.microsoft.com/MSDN/ShowPost.aspx?PostID=308964&SiteID=1
				Dim resourceAssembly As Assembly = cls.GetType.Assembly
				' The base name is the assembly's simple name plus ".Language", so it depends on
				' the resource file's name in that assembly.
				language = New System.Resources.ResourceManager(resourceAssembly.GetName.Name & ".Language", resourceAssembly)
				language.GetResourceSet(System.Globalization.CultureInfo.CurrentCulture, True, True)         ' Test if default language is present
			Catch ex As Exception
				language = Nothing
			End Try

			If (Not language Is Nothing) Then retVal = language.GetString(name)
			' When no resource manager could be created, or the key is absent, the key is returned
			' unchanged.
			If retVal Is Nothing Then retVal = name
		End If

		Return retVal
	End Function

	''' <summary>
	''' Adds one child element per readable property of itemInstace that lacks IgnoreSaveAttribute,
	''' named after the property, to parentNode. Generic IList properties become repeated elements
	''' instead, which XmlToPropertiesFromItemInstace reads back. Every property is written,
	''' including read-only ones.
	''' </summary>
	Private Shared Sub PropertiesFromItemInstaceToXml(itemInstace As Object, xmlDoc As XmlDocument, parentNode As XmlElement)
		For Each pi As PropertyInfo In itemInstace.GetType().GetProperties()
			If (pi.CanRead) Then
                Dim nSave As Boolean = True
				If (pi.GetCustomAttributes(GetType(IgnoreSaveAttribute), False).Count = 0) Then
					Dim propElm As XmlElement = xmlDoc.CreateElement(pi.Name)
					Dim valueRaw As Object = pi.GetValue(itemInstace, Nothing)
					' Collections add their item elements directly to parentNode; nSave stops the
					' unused propElm from being added as well.
					If GetType(IList).IsAssignableFrom(pi.PropertyType) AndAlso pi.PropertyType.IsGenericType Then
						' Collections: one element per item (none for Nothing), as XmlToPropertiesFromItemInstace reads them
						nSave = False
						Dim itemType As Type = pi.PropertyType.GetGenericArguments()(0)
						' A Nothing collection is treated as empty, so no elements are written for
						' it.
						For Each item As Object In If(CType(valueRaw, IList), New ArrayList)
							Dim itemElm As XmlElement = xmlDoc.CreateElement(pi.Name)
							If (Not itemType.IsSealed And Not itemType.IsAbstract) Then
								PropertiesFromItemInstaceToXml(item, xmlDoc, itemElm)
							ElseIf (itemType Is GetType(Bitmap)) Then
								itemElm.AppendChild(xmlDoc.CreateTextNode(Convert.ToBase64String(CType(TypeDescriptor.GetConverter(GetType(Bitmap)).ConvertTo(item, GetType(Byte())), Byte()))))
							Else
								itemElm.AppendChild(xmlDoc.CreateTextNode(Convert.ToString(item, CultureInfo.InvariantCulture)))
							End If
							parentNode.AppendChild(itemElm)
						Next
					ElseIf (valueRaw Is Nothing) Then
						propElm.AppendChild(xmlDoc.CreateTextNode(""))
					Else
						Dim info As PropInfo = GetPropertyInfo(pi, valueRaw)
						Select Case info.Info
							Case PropertyInfoEnum.[Enum]
								' Enums are stored as their numeric value; for example, the third
								' member of a default-numbered enum is written as "2".
								propElm.AppendChild(xmlDoc.CreateTextNode(Convert.ToString(CLng(valueRaw), CultureInfo.InvariantCulture)))

							Case PropertyInfoEnum.Password
								' The password text is passed through Crypto.Encrypt before
								' writing, and the reader passes it through Crypto.Decrypt.
								valueRaw = Crypto.Encrypt(CStr(valueRaw), "ENCRYPTION_KEY_PLACEHOLDER")
								propElm.AppendChild(xmlDoc.CreateTextNode(Convert.ToString(valueRaw, CultureInfo.InvariantCulture)))

							Case PropertyInfoEnum.List
								' Liste als Text abspeichern
								Dim value As String = Convert.ToString(valueRaw, CultureInfo.InvariantCulture)
								propElm.AppendChild(xmlDoc.CreateTextNode(value))

								' Position der Werte speichern
								If (info.ListIndex > 0) Then
									' Index is the 1-based position of the raw value in the list.
									' When the value is not a raw entry, the loop below matches it
									' against each entry's localized text.
									propElm.SetAttribute("Index", info.ListIndex.ToString())
								Else
									' Example: with values {"Low","High"} and the value "Hoch"
									' equal to GetString("High"), Index="2" is written; without a
									' match, no Index is written.
									For Each prp As String In info.List
										If (GetString(prp, itemInstace) = value) Then
											propElm.SetAttribute("Index", (info.List.IndexOf(prp) + 1).ToString())
											Exit For
										End If
									Next
								End If

							Case PropertyInfoEnum.Bitmap
								Dim bit As Bitmap = CType(valueRaw, Bitmap)
								Dim cnv As TypeConverter = TypeDescriptor.GetConverter(GetType(Bitmap))
								' The Bitmap's TypeConverter turns the image into a byte array,
								' which is stored as Base64; the reader decodes it into a new
								' Bitmap.
								propElm.AppendChild(xmlDoc.CreateTextNode(Convert.ToBase64String(CType(cnv.ConvertTo(bit, GetType(Byte())), Byte()))))

							Case PropertyInfoEnum.Ignore
                                nSave = False

							Case Else
								' Combined flags and Type properties land here and are written as
								' their invariant string; Type values are not restored on read.
								propElm.AppendChild(xmlDoc.CreateTextNode(Convert.ToString(valueRaw, CultureInfo.InvariantCulture)))
						End Select
					End If
                    ' A Nothing value still produces an empty element, which the reader skips.
                    If (nSave = True) Then parentNode.AppendChild(propElm)
                End If
			End If
		Next
	End Sub

	''' <summary>
	''' Returns the text of the first child element matching nodeName, or defaultValue when that
	''' element is missing or its text is empty.
	''' </summary>
	Private Shared Function ReadNodeText(node As XmlNode, nodeName As String, Optional defaultValue As String = "") As String
		Dim propElm As XmlElement = DirectCast(node.SelectSingleNode(nodeName), XmlElement)
		Dim nValue As String = ""
		If (Not propElm Is Nothing) Then
			nValue = propElm.InnerText
		End If
		If (nValue.Length = 0) Then
			nValue = defaultValue
		End If
		Return nValue
	End Function

	''' <summary>
	''' GetAttribute returns "" for a missing attribute, so both a missing and an empty attribute
	''' give defaultValue.
	''' </summary>
	Private Shared Function ReadNodeAttribute(node As XmlElement, attributeName As String, Optional defaultValue As String = "") As String
		Dim nValue As String = defaultValue
		If (node.GetAttribute(attributeName).Length > 0) Then
			nValue = node.GetAttribute(attributeName)
		End If
		If (nValue.Length = 0) Then
			nValue = defaultValue
		End If
		Return nValue
	End Function

    ''' <summary>
    ''' Reads an attribute of the child element matching name; a missing element, an empty attribute
    ''' or any exception gives defaultValue.
    ''' </summary>
    Private Shared Function ReadNodeTextAttribute(xmlAction As XmlElement, name As String, attribute As String, Optional defaultValue As String = "") As String
        Dim attributValue As String

        Try
            Dim propElm As XmlElement = DirectCast(xmlAction.SelectSingleNode(name), XmlElement)
            If (propElm Is Nothing) Then
                Return defaultValue
            End If

            attributValue = propElm.GetAttribute(attribute)
            If (attributValue Is Nothing) OrElse (attributValue.Length = 0) Then attributValue = defaultValue

        Catch ex As Exception
            attributValue = defaultValue
        End Try
        Return attributValue
    End Function

#End Region

#End Region

End Class
