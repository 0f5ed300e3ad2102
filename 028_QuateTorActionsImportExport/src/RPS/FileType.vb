' Maps one File entry of the neutral file list: eleven string properties become XML attributes and
' Value becomes the element text. FileListType holds these objects in its File list, which is why
' the element is named File there. Serialization goes through one shared XmlSerializer: Serialize
' renders to an in-memory string, Save writes that string to disk, and Load reads a file's text
' and hands it to Deserialize(String). Each Boolean overload wraps the throwing version, returning
' False and passing the caught exception out instead of throwing.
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
	System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=True)> _
	Public Class FileType

		''' <summary>
		''' Every field starts as Nothing. XmlSerializer leaves out an attribute whose value is
		''' Nothing, and on reading it sets an attribute that is missing to Nothing but one written
		''' as "" to an empty string.
		''' </summary>
		Private fileNameField As String

		Private descriptionField As String

		Private pathField As String

		Private versionField As String

		Private repositoryTargetField As String

		Private categoryTargetField As String

		Private entityTypeField As String

		Private codEntityField As String

		Private parentCodeField As String

		Private parentVersionField As String

		Private parentTaskField As String

		Private valueField As String

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property FileName() As String
			Get
				Return Me.fileNameField
			End Get
			Set(value As String)
				Me.fileNameField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property Description() As String
			Get
				Return Me.descriptionField
			End Get
			Set(value As String)
				Me.descriptionField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property Path() As String
			Get
				Return Me.pathField
			End Get
			Set(value As String)
				Me.pathField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property Version() As String
			Get
				Return Me.versionField
			End Get
			Set(value As String)
				Me.versionField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property RepositoryTarget() As String
			Get
				Return Me.repositoryTargetField
			End Get
			Set(value As String)
				Me.repositoryTargetField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property CategoryTarget() As String
			Get
				Return Me.categoryTargetField
			End Get
			Set(value As String)
				Me.categoryTargetField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property EntityType() As String
			Get
				Return Me.entityTypeField
			End Get
			Set(value As String)
				Me.entityTypeField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property CodEntity() As String
			Get
				Return Me.codEntityField
			End Get
			Set(value As String)
				Me.codEntityField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property ParentCode() As String
			Get
				Return Me.parentCodeField
			End Get
			Set(value As String)
				Me.parentCodeField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property ParentVersion() As String
			Get
				Return Me.parentVersionField
			End Get
			Set(value As String)
				Me.parentVersionField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property ParentTask() As String
			Get
				Return Me.parentTaskField
			End Get
			Set(value As String)
				Me.parentTaskField = value
			End Set
		End Property

		''' <summary>
		''' XmlTextAttribute binds this property to the character content between the start and end
		''' tags rather than to an attribute.
		''' </summary>
		<System.Xml.Serialization.XmlTextAttribute()> _
		Public Property Value() As String
			Get
				Return Me.valueField
			End Get
			Set(value As String)
				Me.valueField = value
			End Set
		End Property

		''' <summary>
		''' Cached serializer shared by all instances, because building an XmlSerializer for a type
		''' is costly; it is created on first use by the Serializer property.
		''' </summary>
		Private Shared sSerializer As XmlSerializer

		Private Shared ReadOnly Property Serializer As XmlSerializer
			Get
				If (sSerializer Is Nothing) Then
					sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(FileType))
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
			' When a FileType is serialized on its own, XmlRootAttribute names no element, so the
			' root is written as FileType rather than File; only inside FileListType does it
			' appear as File.
			Dim sr As StreamReader = Nothing
			Dim ms As MemoryStream = Nothing

			Try
				ms = New MemoryStream()

				Dim xs As New XmlWriterSettings()
				' The writer's encoding sets the encoding named in the XML declaration, and the
				' same encoding is used to read the bytes back below, so the returned text matches
				' what was declared.
				xs.Encoding = encoding

				Dim xw As XmlWriter = XmlWriter.Create(ms, xs)

				Serializer.Serialize(xw, Me)
				' The serializer leaves the stream position at the end; without rewinding to 0,
				' ReadToEnd would return an empty string.
				ms.Seek(0, SeekOrigin.Begin)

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

		''' <summary>
		''' Default overload; it writes a UTF-8 declaration.
		''' </summary>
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
		Public Shared Function Deserialize(xml As String, ByRef obj As FileType, ByRef exception As Exception) As Boolean
			' Both outputs are cleared first, so on failure the caller gets obj = Nothing and the
			' exception, and on success exception stays Nothing.
			exception = Nothing
			obj = Nothing
			Try
				obj = Deserialize(xml)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function

		''' <summary>
		''' Same as the three-argument form, but the caller only learns success or failure; the
		''' exception is dropped.
		''' </summary>
		Public Shared Function Deserialize(xml As String, ByRef obj As FileType) As Boolean
			Dim exception As Exception = Nothing
			Return Deserialize(xml, obj, exception)
		End Function

		Public Shared Function Deserialize(xml As String) As FileType
			Dim sr As StringReader = Nothing

			Try
				sr = New StringReader(xml)
				' The input must have a root element named FileType in no namespace; any other
				' root, such as a bare File element, makes XmlSerializer throw
				' InvalidOperationException.
				Return DirectCast(Serializer.[Deserialize](System.Xml.XmlReader.Create(sr)), FileType)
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
			' The result reports whether both serializing and writing succeeded; any exception
			' from either step goes into the exception argument.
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
				' The XML is built before the file is opened, so a serialization error leaves an
				' existing file untouched instead of truncating it.
				Dim xml As String = Serialize(encoding)

				' Append is False, so an existing file is overwritten.
				sw = New StreamWriter(fileName, False, encoding)
				' WriteLine adds a trailing newline after the XML text.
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
		Public Shared Function Load(fileName As String, encoding As Encoding, ByRef obj As FileType, ByRef exception As Exception) As Boolean
			' Same pattern as the Deserialize wrapper: obj is Nothing and exception is set when
			' the file cannot be opened, read or parsed.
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

		Public Shared Function Load(fileName As String, ByRef obj As FileType, ByRef exception As Exception) As Boolean
			Return Load(fileName, Encoding.UTF8, obj, exception)
		End Function

		Public Shared Function Load(fileName As String, ByRef obj As FileType) As Boolean
			Dim exception As Exception = Nothing
			Return Load(fileName, obj, exception)
		End Function

		''' <summary>
		''' Reads the file as UTF-8 unless the file starts with a byte order mark for another
		''' encoding.
		''' </summary>
		Public Shared Function Load(fileName As String) As FileType
			Return Load(fileName, Encoding.UTF8)
		End Function

		Public Shared Function Load(fileName As String, encoding As Encoding) As FileType
			Dim fs As FileStream = Nothing
			Dim sr As StreamReader = Nothing

			Try
				' FileMode.Open throws if the file does not exist; the file is only read.
				fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)

				' This StreamReader constructor still detects a byte order mark, which takes
				' precedence over the encoding passed in.
				sr = New StreamReader(fs, encoding)
				Dim xml As String = sr.ReadToEnd()
				sr.Close()
				fs.Close()

				' Parsing happens after both streams are closed; the whole file is already held in
				' memory as a string.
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
