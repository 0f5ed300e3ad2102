Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization


Imports QuateTor.Actions
Imports QuateTor.Interfaces

Namespace RPS

#Region "Rps Neutral Format"

	'<?xml version="1.0" encoding="utf-8"?>
	'<FileList>
	'	<File FileName="PD-342019_CAD_PG-0012-_DW4R2501_04.PDF"
	'	 Description=""
	'	 Path="\Storage\SM_Storage_Prod\31-12_PDF\PD-342019_CAD_PG-0012-_DW4R2501_04.PDF"
	'	 Version=""
	'	 RepositoryTarget="RPS_MC217_Prod_PDF"
	'	 CategoryTarget=""
	'	 EntityType=""
	'	 CodEntity=""
	'	 ParentCode=""
	'	 ParentVersion=""
	'	 ParentTask="">RPS</File>
	'</FileList>

	<System.SerializableAttribute(), _
	System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3190.0"), _
	System.ComponentModel.DesignerCategoryAttribute("code"), _
	System.Xml.Serialization.XmlRootAttribute("FileList", [Namespace]:="", IsNullable:=False)> _
	Public Class FileListType

		''' <summary>
		''' Root type of the archive file list the export writes: a FileList element holding one
		''' File element per entry, as in the sample above. The constructor creates an empty list,
		''' so entries can be added without a null check.
		''' </summary>
		Private fileField As List(Of FileType)

		Public Sub New()
			MyBase.New
			Me.fileField = New List(Of FileType)
		End Sub

		''' <summary>
		''' Entries are written as repeated File children directly under FileList, with no wrapper
		''' element. An empty list gives an empty FileList element.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute("File")> _
		Public Property File() As List(Of FileType)
			Get
				Return Me.fileField
			End Get
			Set(value As List(Of FileType))
				Me.fileField = value
			End Set
		End Property


		''' <summary>
		''' Built on first use and then reused, because constructing an XmlSerializer is costly.
		''' </summary>
		Private Shared sSerializer As XmlSerializer

		Private Shared ReadOnly Property Serializer As XmlSerializer
			Get
				If (sSerializer Is Nothing) Then
					sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(FileListType))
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
				ms = New MemoryStream()

				' Default settings write an XML declaration naming the encoding and no
				' indentation. Because no namespaces are passed, the serializer adds xmlns:xsi and
				' xmlns:xsd to the root.
				Dim xs As New XmlWriterSettings()
				xs.Encoding = encoding

				Dim xw As XmlWriter = XmlWriter.Create(ms, xs)

				Serializer.Serialize(xw, Me)
				' Rewind before reading, since the writer leaves the position at the end of the
				' stream.
				ms.Seek(0, SeekOrigin.Begin)

				' StreamReader consumes the byte order mark the writer emits, so the returned
				' string starts at the declaration.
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
		Public Shared Function Deserialize(xml As String, ByRef obj As FileListType, ByRef exception As Exception) As Boolean
			exception = Nothing
			obj = Nothing
			Try
				' Any failure, including a root other than FileList, returns False with the
				' exception, and obj stays Nothing.
				obj = Deserialize(xml)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function

		Public Shared Function Deserialize(xml As String, ByRef obj As FileListType) As Boolean
			Dim exception As Exception = Nothing
			Return Deserialize(xml, obj, exception)
		End Function

		Public Shared Function Deserialize(xml As String) As FileListType
			Dim sr As StringReader = Nothing

			Try
				sr = New StringReader(xml)
				' Input is already a string, so the encoding named in its declaration is not used
				' for decoding.
				Return DirectCast(Serializer.[Deserialize](System.Xml.XmlReader.Create(sr)), FileListType)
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
		Public Shared Function Load(fileName As String, encoding As Encoding, ByRef obj As FileListType, ByRef exception As Exception) As Boolean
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

		Public Shared Function Load(fileName As String, ByRef obj As FileListType, ByRef exception As Exception) As Boolean
			Return Load(fileName, Encoding.UTF8, obj, exception)
		End Function

		Public Shared Function Load(fileName As String, ByRef obj As FileListType) As Boolean
			Dim exception As Exception = Nothing
			Return Load(fileName, obj, exception)
		End Function

		Public Shared Function Load(fileName As String) As FileListType
			Return Load(fileName, Encoding.UTF8)
		End Function

		Public Shared Function Load(fileName As String, encoding As Encoding) As FileListType
			Dim fs As FileStream = Nothing
			Dim sr As StreamReader = Nothing

			Try
				' FileMode.Open throws if the file does not exist; the Boolean Load overloads turn
				' that into a False result.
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

#End Region

End Namespace
