Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic

Namespace SouMatrix

	<System.SerializableAttribute(), _
	System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"), _
	System.ComponentModel.DesignerCategoryAttribute("code"), _
	System.Xml.Serialization.XmlRootAttribute("businessobjects", [Namespace]:="", IsNullable:=False)> _
	Public Class businessobjectsType

		''' <summary>
		''' Root type of a businessobjects exchange file: a flat sequence of object elements.
		''' Serialize writes it with tab indentation, no XML declaration and no namespace
		''' declarations.
		''' </summary>
		Private objectField As List(Of objectType)

		Public Sub New()
			MyBase.New
			Me.objectField = New List(Of objectType)
		End Sub

		''' <summary>
		''' Each list item is written as a repeated object child directly under the root, with no
		''' wrapper element.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute("object")> _
		Public Property [object]() As List(Of objectType)
			Get
				Return Me.objectField
			End Get
			Set(value As List(Of objectType))
				Me.objectField = value
			End Set
		End Property

		''' <summary>
		''' Built on first use and then reused, because constructing an XmlSerializer generates
		''' serialization code for the type and is costly.
		''' </summary>
		Private Shared sSerializer As XmlSerializer

		Private Shared ReadOnly Property Serializer As XmlSerializer
			Get
				If (sSerializer Is Nothing) Then
					sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(businessobjectsType))
				End If
				Return sSerializer
			End Get
		End Property

#Region "Serialize/Deserialize"
		''' <summary>
		''' Serializes current EntityBase object into an XML document
		''' </summary>
		''' <returns>string XML value</returns>
		Overridable Function Serialize(encoding As Encoding) As String
			Dim sr As StreamReader = Nothing
			Dim ms As MemoryStream = Nothing

			Try
				Dim ns As New XmlSerializerNamespaces()
				' Mapping the empty prefix to the empty namespace stops the serializer from adding
				' its default xmlns:xsi and xmlns:xsd declarations to the root.
				ns.Add("", "")

				ms = New MemoryStream()


				' No declaration is written, so the returned string names no encoding.
				Dim xs As New XmlWriterSettings() With {
					.Indent = True,
					.IndentChars = vbTab,
					.OmitXmlDeclaration = True
				}

				xs.Encoding = encoding
				Dim xw As XmlWriter = XmlWriter.Create(ms, xs)

				Serializer.Serialize(xw, Me, ns)
				' Rewind before reading, since the writer leaves the position at the end of the
				' stream.
				ms.Seek(0, SeekOrigin.Begin)

				' StreamReader consumes the byte order mark the writer emits, so it does not
				' appear in the returned string.
				sr = New StreamReader(ms, encoding)
				Return sr.ReadToEnd()
			Finally
				If sr IsNot Nothing Then
					sr.Dispose()
				End If

				If ms IsNot Nothing Then
					ms.Dispose()
				End If
			End Try
		End Function

		Overridable Function Serialize() As String
			Return Serialize(Encoding.UTF8)
		End Function

		''' <summary>
		''' Deserializes workflow markup into an EntityBase object
		''' </summary>
		''' <param name="xml">string workflow markup to deserialize</param>
		''' <param name="obj">Output EntityBase object</param>
		''' <param name="exception">output Exception value if deserialize failed</param>
		''' <returns>true if this EntityBase object was deserialized; otherwise, false</returns>
		Public Shared Function Deserialize(xml As String, ByRef obj As businessobjectsType, ByRef exception As Exception) As Boolean
			exception = Nothing
			obj = Nothing
			Try
				' Any failure, from malformed XML to an unexpected root element, returns False
				' with the exception, and obj stays Nothing.
				obj = Deserialize(xml)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function

		Public Shared Function Deserialize(xml As String, ByRef obj As businessobjectsType) As Boolean
			Dim exception As Exception = Nothing
			Return Deserialize(xml, obj, exception)
		End Function

		Public Shared Function Deserialize(xml As String) As businessobjectsType
			Dim sr As StringReader = Nothing

			Try
				sr = New StringReader(xml)
				Return DirectCast(Serializer.[Deserialize](System.Xml.XmlReader.Create(sr)), businessobjectsType)
			Finally
				If sr IsNot Nothing Then
					sr.Dispose()
				End If
			End Try
		End Function

		''' <summary>
		''' Serializes current EntityBase object into file
		''' </summary>
		''' <param name="fileName">full path of outupt xml file</param>
		''' <param name="exception">output Exception value if failed</param>
		''' <returns>true if can serialize and save into file; otherwise, false</returns>
		Overridable Function Save(fileName As String, encoding As Encoding, ByRef exception As Exception) As Boolean
			exception = Nothing

			Try
				Save(fileName, encoding)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function

		Overridable Function Save(fileName As String, ByRef exception As Exception) As Boolean
			Return Save(fileName, Encoding.UTF8, exception)
		End Function

		Overridable Sub Save(fileName As String)
			Save(fileName, Encoding.UTF8)
		End Sub

		Overridable Sub Save(fileName As String, encoding As Encoding)
			Dim sw As StreamWriter = Nothing

			Try
				Dim xml As String = Serialize(encoding)

				' An existing file is overwritten, and WriteLine adds a line break after the XML.
				sw = New StreamWriter(fileName, False, encoding)
				sw.WriteLine(xml)
				sw.Close()
			Finally

				If sw IsNot Nothing Then
					sw.Dispose()
				End If
			End Try
		End Sub

		''' <summary>
		''' Deserializes xml markup from file into an EntityBase object
		''' </summary>
		''' <param name="fileName">string xml file to load and deserialize</param>
		''' <param name="obj">Output EntityBase object</param>
		''' <param name="exception">output Exception value if deserialize failed</param>
		''' <returns>true if this EntityBase object was deserialized; otherwise, false</returns>
		Public Shared Function Load(fileName As String, encoding As Encoding, ByRef obj As businessobjectsType, ByRef exception As Exception) As Boolean
			exception = Nothing
			obj = Nothing
			Try
				obj = Load(fileName, encoding)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function

		Public Shared Function Load(fileName As String, ByRef obj As businessobjectsType, ByRef exception As Exception) As Boolean
			Return Load(fileName, Encoding.UTF8, obj, exception)
		End Function

		Public Shared Function Load(fileName As String, ByRef obj As businessobjectsType) As Boolean
			Dim exception As Exception = Nothing
			Return Load(fileName, obj, exception)
		End Function

		Public Shared Function Load(fileName As String) As businessobjectsType
			Return Load(fileName, Encoding.UTF8)
		End Function

		Public Shared Function Load(fileName As String, encoding As Encoding) As businessobjectsType
			Dim fs As FileStream = Nothing
			Dim sr As StreamReader = Nothing

			Try
				' FileMode.Open throws if the file does not exist; the Boolean overloads turn that
				' into a False result.
				fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)

				' A byte order mark in the file takes precedence over the encoding argument.
				sr = New StreamReader(fs, encoding)
				Dim xml As String = sr.ReadToEnd()
				sr.Close()
				fs.Close()

				Return Deserialize(xml)
			Finally
				If fs IsNot Nothing Then
					fs.Dispose()
				End If
				If sr IsNot Nothing Then
					sr.Dispose()
				End If
			End Try
		End Function
#End Region
	End Class
End Namespace
