' Maps a transaction XML document onto a tree of five classes that XmlSerializer reads and writes.
' A transaction holds bom entries, each bom holds a header of column definitions and a list of
' rows, and each row holds cells tagged with a column number. Every class carries the same
' helpers: a shared XmlSerializer built on first use, Serialize to a string, three Deserialize
' overloads, and SaveToFile and LoadFromFile pairs built on those string forms. The throwing
' overloads do the work, while the Boolean overloads call them, clear their ByRef outputs first
' and turn any exception into False. Loading reads the whole file before parsing, and saving
' serializes fully before the file is opened.
Option Strict Off
Option Explicit On

Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Namespace EPDM

	''' <summary>
	''' Root of the tree. With no XmlRoot attribute, XmlSerializer names the root element after the
	''' class, so Deserialize and LoadFromFile expect a root element named
	''' xmlTransactionsTransaction and throw for any other root name. The date, type and vaultname
	''' values are attributes on that element, and each bom child becomes one item of the bom list.
	''' </summary>
	<System.SerializableAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Public Class xmlTransactionsTransaction
		
		''' <summary>
		''' Filled from repeated bom child elements. The constructor creates it empty, so a
		''' transaction with no bom elements reads back with a zero-length list rather than Nothing.
		''' </summary>
		Private bomField As System.Collections.Generic.List(Of xmlTransactionsTransactionBom)

		''' <summary>
		''' Parsed as an unsigned 32-bit attribute. Text outside 0 through 4294967295, such as -1 or
		''' a non-numeric value, makes deserialization throw. An absent attribute leaves it at 0.
		''' </summary>
		Private dateField As UInteger

		''' <summary>
		''' Kept as free text, while the bom-level type is numeric. Any string is accepted here, and
		''' Nothing leaves the attribute out of the output.
		''' </summary>
		Private typeField As String

		Private vaultnameField As String

		Public Sub New()
            ' XmlSerializer runs this constructor before reading and appends parsed bom elements
            ' to this list. Code that builds a transaction by hand can also call bom.Add
            ' immediately.
            bomField = New System.Collections.Generic.List(Of xmlTransactionsTransactionBom)
		End Sub
		
		''' <summary>
		''' XmlElement on a list flattens it. Each item is written as its own bom element directly
		''' under the transaction, with no wrapping element, and on reading each bom child is added
		''' in document order. If the list is set to Nothing, no bom elements are written.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute("bom")>  _
		Public Property bom() As System.Collections.Generic.List(Of xmlTransactionsTransactionBom)
			Get
				Return Me.bomField
			End Get
			Set
				Me.bomField = value
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttributeAttribute()>  _
		Public Property [date]() As UInteger
			Get
				Return Me.dateField
			End Get
			Set
				Me.dateField = value
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttributeAttribute()>  _
		Public Property type() As String
			Get
				Return Me.typeField
			End Get
			Set
				Me.typeField = value
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttributeAttribute()>  _
		Public Property vaultname() As String
			Get
				Return Me.vaultnameField
			End Get
			Set
				Me.vaultnameField = value
			End Set
		End Property
        ''' <summary>
        ''' Shared by all instances of this class and created on first use by the Serializer
        ''' property, because building an XmlSerializer for a type is costly. Every helper below
        ''' goes through it.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New XmlSerializer(GetType(xmlTransactionsTransaction))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Writes this object to a MemoryStream, rewinds it and reads it back as text. The
        ''' StreamReader detects the encoding the serializer used, so the result is a complete
        ''' document starting with an XML declaration.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim reader As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Dim result As String

            Try
                ms = New MemoryStream()
                Serializer.Serialize(ms, Me)
                ' Without the rewind, the position stays at the end of the written data and
                ' ReadToEnd returns an empty string.
                ms.Seek(0, SeekOrigin.Begin)
                reader = New StreamReader(ms)
                result = reader.ReadToEnd()
            Finally
                ' Disposing the reader also closes the MemoryStream it wraps. The later Dispose on
                ' ms does no harm and still releases the stream if the StreamReader was never
                ' created.
                If reader IsNot Nothing Then
                    reader.Dispose()
                End If

                If ms IsNot Nothing Then
                    ms.Dispose()
                End If
            End Try

            Return result
        End Function
        ''' <summary>
        ''' Non-throwing form. Both outputs are cleared before the attempt. On False, obj is Nothing
        ''' and exception holds the cause, whether malformed XML, a wrong root element or an
        ''' out-of-range number. On True, exception stays Nothing.
        ''' </summary>
        Public Shared Function Deserialize(xml As String, ByRef obj As xmlTransactionsTransaction, ByRef exception As Exception) As Boolean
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
        ''' Discards the failure cause for callers that only need to know whether obj was produced.
        ''' </summary>
        Public Shared Function Deserialize(xml As String, ByRef obj As xmlTransactionsTransaction) As Boolean
            Dim ex As Exception = Nothing
            Return Deserialize(xml, obj, ex)
        End Function

        ''' <summary>
        ''' Throwing form used by every other load path. A Nothing xml makes the StringReader
        ''' constructor throw ArgumentNullException. Content errors surface from XmlSerializer as
        ''' InvalidOperationException wrapping the underlying cause; for example, date="abc" fails
        ''' here.
        ''' </summary>
        Public Shared Function Deserialize(xml As String) As xmlTransactionsTransaction
            Dim reader As StringReader = Nothing

            Try
                reader = New StringReader(xml)
                ' The cast cannot fail after a successful read, because the serializer was built
                ' for exactly this type.
                Return DirectCast(Serializer.Deserialize(XmlReader.Create(reader)), xmlTransactionsTransaction)
            Finally
                If reader IsNot Nothing Then
                    reader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Returns False with the cause instead of throwing. It calls the Overridable Sub, so an
        ''' override of SaveToFile or Serialize in a subclass still takes effect.
        ''' </summary>
        Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing

            Try
                SaveToFile(fileName)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Serializes before opening the file, so a serialization failure leaves any existing file
        ''' untouched. Once CreateText runs, an existing file is replaced.
        ''' </summary>
        Public Overridable Sub SaveToFile(fileName As String)
            Dim writer As StreamWriter = Nothing

            Try
                Dim result As String = Serialize()
                Dim file As FileInfo = New FileInfo(fileName)

                ' Creates the file or overwrites it, writing UTF-8. A missing directory or denied
                ' access throws here.
                writer = file.CreateText()
                ' WriteLine adds a newline after the document. Deserialize ignores this trailing
                ' whitespace when the file is loaded again.
                writer.WriteLine(result)
                ' Close flushes the buffered text to disk. The Dispose in Finally adds nothing on
                ' success but releases the handle if WriteLine throws.
                writer.Close()
            Finally
                If writer IsNot Nothing Then
                    writer.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Reports a missing file, an I/O error or bad XML as False with the cause in exception. In
        ''' each of those cases obj stays Nothing.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As xmlTransactionsTransaction, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing

            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Same as the three-argument form, except that the exception is dropped.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As xmlTransactionsTransaction) As Boolean
            Dim ex As Exception = Nothing
            Return LoadFromFile(fileName, obj, ex)
        End Function

        ''' <summary>
        ''' Reads the entire file into one string and hands it to Deserialize(String). FileMode.Open
        ''' throws FileNotFoundException for a missing path instead of creating the file.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String) As xmlTransactionsTransaction
            Dim file As FileStream = Nothing
            Dim sr As StreamReader = Nothing

            Try
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file)
                Dim result As String = sr.ReadToEnd()
                ' Closing both before parsing releases the file handle while the string is
                ' deserialized. The Finally block then matters only when opening or reading fails
                ' partway.
                sr.Close()
                file.Close()

                Return Deserialize(result)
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
	
	''' <summary>
	''' Holds one bom: five identifying attributes, a bomheader element wrapping the column
	''' definitions, and a flat run of bomrow elements. When saved or loaded through its own
	''' helpers, its root element is named xmlTransactionsTransactionBom.
	''' </summary>
	<System.SerializableAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
	Public Class xmlTransactionsTransactionBom
		
		''' <summary>
		''' Column definitions in header order. Unlike the rows, they are serialized inside one
		''' wrapping element.
		''' </summary>
		Private bomheaderField As System.Collections.Generic.List(Of xmlTransactionsTransactionBomBomcol)

		''' <summary>
		''' Rows appear as repeated bomrow elements directly under bom, with no wrapper, in list
		''' order.
		''' </summary>
		Private bomrowField As System.Collections.Generic.List(Of xmlTransactionsTransactionBomBomrow)

		''' <summary>
		''' Unsigned 32-bit attribute. A missing attribute reads as 0, and a negative or non-numeric
		''' value makes the read throw.
		''' </summary>
		Private config_idField As UInteger

		Private config_nameField As String

		''' <summary>
		''' UShort, so only 0 through 65535 parse. A document_id of 70000 makes Deserialize throw.
		''' The whole tree is read in one pass, so an enclosing transaction then fails to load as
		''' well.
		''' </summary>
		Private document_idField As UShort

		Private document_pathField As String

		''' <summary>
		''' Numeric here, whereas the transaction's type attribute is a string. A non-numeric value
		''' at this level fails to parse.
		''' </summary>
		Private typeField As UInteger
		
		Public Sub New()
            ' Both lists start empty, so a bom with no header or no rows reads back with
            ' zero-length lists. An empty but non-Nothing bomheader list is still written as an
            ' empty bomheader element.
            bomrowField = New System.Collections.Generic.List(Of xmlTransactionsTransactionBomBomrow)
            bomheaderField = New System.Collections.Generic.List(Of xmlTransactionsTransactionBomBomcol)
		End Sub
		
		''' <summary>
		''' XmlArrayItem wraps the items in a single bomheader element with one bomcol child per
		''' entry; two columns give a bomheader holding two bomcol elements. With IsNullable false,
		''' a Nothing entry is not written as a nil element.
		''' </summary>
		<System.Xml.Serialization.XmlArrayItemAttribute("bomcol", IsNullable:=false)>  _
		Public Property bomheader() As System.Collections.Generic.List(Of xmlTransactionsTransactionBomBomcol)
			Get
				Return Me.bomheaderField
			End Get
			Set
				Me.bomheaderField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute("bomrow")>  _
		Public Property bomrow() As System.Collections.Generic.List(Of xmlTransactionsTransactionBomBomrow)
			Get
				Return Me.bomrowField
			End Get
			Set
				Me.bomrowField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttributeAttribute()>  _
		Public Property config_id() As UInteger
			Get
				Return Me.config_idField
			End Get
			Set
				Me.config_idField = value
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttributeAttribute()>  _
		Public Property config_name() As String
			Get
				Return Me.config_nameField
			End Get
			Set
				Me.config_nameField = value
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttributeAttribute()>  _
		Public Property document_id() As UShort
			Get
				Return Me.document_idField
			End Get
			Set
				Me.document_idField = value
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttributeAttribute()>  _
		Public Property document_path() As String
			Get
				Return Me.document_pathField
			End Get
			Set
				Me.document_pathField = value
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttributeAttribute()>  _
		Public Property type() As UInteger
			Get
				Return Me.typeField
			End Get
			Set
				Me.typeField = value
			End Set
		End Property
        ''' <summary>
        ''' Separate from the transaction's serializer. This one treats a bom as a root element, so
        ''' these helpers handle a bom saved or loaded on its own.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New XmlSerializer(GetType(xmlTransactionsTransactionBom))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Produces a standalone document for this bom, with its own XML declaration and the class
        ''' name as root element, rather than the bom element used inside a transaction.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim reader As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Dim result As String

            Try
                ms = New MemoryStream()
                Serializer.Serialize(ms, Me)
                ms.Seek(0, SeekOrigin.Begin)
                reader = New StreamReader(ms)
                result = reader.ReadToEnd()
            Finally
                If reader IsNot Nothing Then
                    reader.Dispose()
                End If

                If ms IsNot Nothing Then
                    ms.Dispose()
                End If
            End Try

            Return result
        End Function
        ''' <summary>
        ''' Returns False instead of throwing. For example, XML whose root is bom, as the element
        ''' appears inside a transaction, fails because the expected root is
        ''' xmlTransactionsTransactionBom; obj is then Nothing.
        ''' </summary>
        Public Shared Function Deserialize(xml As String, ByRef obj As xmlTransactionsTransactionBom, ByRef exception As Exception) As Boolean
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

        Public Shared Function Deserialize(xml As String, ByRef obj As xmlTransactionsTransactionBom) As Boolean
            Dim ex As Exception = Nothing
            Return Deserialize(xml, obj, ex)
        End Function

        ''' <summary>
        ''' Parses the whole bom subtree, so header columns, rows and their cells all come back in
        ''' one call. Input element order becomes list order.
        ''' </summary>
        Public Shared Function Deserialize(xml As String) As xmlTransactionsTransactionBom
            Dim reader As StringReader = Nothing

            Try
                reader = New StringReader(xml)
                Return DirectCast(Serializer.Deserialize(XmlReader.Create(reader)), xmlTransactionsTransactionBom)
            Finally
                If reader IsNot Nothing Then
                    reader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' An invalid path or a write failure comes back as False with the exception, not as a
        ''' throw.
        ''' </summary>
        Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing

            Try
                SaveToFile(fileName)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes a standalone bom document. Its root differs from a transaction's, so the
        ''' transaction's LoadFromFile cannot read a file saved here.
        ''' </summary>
        Public Overridable Sub SaveToFile(fileName As String)
            Dim writer As StreamWriter = Nothing

            Try
                Dim result As String = Serialize()
                Dim file As FileInfo = New FileInfo(fileName)

                writer = file.CreateText()
                writer.WriteLine(result)
                writer.Close()
            Finally
                If writer IsNot Nothing Then
                    writer.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Every exception from the load, including FileNotFoundException, ends as False with obj
        ''' left Nothing.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As xmlTransactionsTransactionBom, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing

            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(fileName As String, ByRef obj As xmlTransactionsTransactionBom) As Boolean
            Dim ex As Exception = Nothing
            Return LoadFromFile(fileName, obj, ex)
        End Function

        ''' <summary>
        ''' The file must hold a bom document rooted at the class name. All of it is read into
        ''' memory before parsing starts.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String) As xmlTransactionsTransactionBom
            Dim file As FileStream = Nothing
            Dim sr As StreamReader = Nothing

            Try
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file)
                Dim result As String = sr.ReadToEnd()
                sr.Close()
                file.Close()

                Return Deserialize(result)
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
	
	''' <summary>
	''' Column definition held entirely in three attributes, with no child elements. Inside a bom it
	''' appears as a bomcol element within bomheader.
	''' </summary>
	<System.SerializableAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
	Public Class xmlTransactionsTransactionBomBomcol
		
		''' <summary>
		''' Unsigned 32-bit column number. Nothing here checks that it is unique within the header
		''' or that any cell refers to it.
		''' </summary>
		Private col_noField As UInteger
		
		Private nameField As String
		
		''' <summary>
		''' Free text, stored exactly as read. No set of allowed values is enforced.
		''' </summary>
		Private alignmentField As String

        ''' <summary>
        ''' XmlSerializer needs a public parameterless constructor to create instances while
        ''' reading.
        ''' </summary>
        Public Sub New()
        End Sub

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property col_no() As UInteger
            Get
                Return Me.col_noField
            End Get
            Set
                Me.col_noField = value
            End Set
        End Property
		
		<System.Xml.Serialization.XmlAttributeAttribute()>  _
		Public Property name() As String
			Get
				Return Me.nameField
			End Get
			Set
				Me.nameField = value
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttributeAttribute()>  _
		Public Property alignment() As String
			Get
				Return Me.alignmentField
			End Get
			Set
				Me.alignmentField = value
			End Set
		End Property
        ''' <summary>
        ''' Built for this class as a root type, so loading a lone column definition expects the
        ''' root element xmlTransactionsTransactionBomBomcol.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New XmlSerializer(GetType(xmlTransactionsTransactionBomBomcol))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' For a column with col_no 2 and a name set, the result is a document whose root element
        ''' carries col_no="2" and the name attribute. Alignment is left out while it is Nothing.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim reader As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Dim result As String

            Try
                ms = New MemoryStream()
                Serializer.Serialize(ms, Me)
                ms.Seek(0, SeekOrigin.Begin)
                reader = New StreamReader(ms)
                result = reader.ReadToEnd()
            Finally
                If reader IsNot Nothing Then
                    reader.Dispose()
                End If

                If ms IsNot Nothing Then
                    ms.Dispose()
                End If
            End Try

            Return result
        End Function
        ''' <summary>
        ''' Clears obj first, so on False obj is Nothing and exception carries the parse or argument
        ''' error.
        ''' </summary>
        Public Shared Function Deserialize(xml As String, ByRef obj As xmlTransactionsTransactionBomBomcol, ByRef exception As Exception) As Boolean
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

        Public Shared Function Deserialize(xml As String, ByRef obj As xmlTransactionsTransactionBomBomcol) As Boolean
            Dim ex As Exception = Nothing
            Return Deserialize(xml, obj, ex)
        End Function

        ''' <summary>
        ''' A col_no attribute of -1 or text fails to parse as UInteger and makes this throw.
        ''' </summary>
        Public Shared Function Deserialize(xml As String) As xmlTransactionsTransactionBomBomcol
            Dim reader As StringReader = Nothing

            Try
                reader = New StringReader(xml)
                Return DirectCast(Serializer.Deserialize(XmlReader.Create(reader)), xmlTransactionsTransactionBomBomcol)
            Finally
                If reader IsNot Nothing Then
                    reader.Dispose()
                End If
            End Try
        End Function

        Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing

            Try
                SaveToFile(fileName)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Serializes before CreateText, so a failed serialization leaves an existing file
        ''' unchanged.
        ''' </summary>
        Public Overridable Sub SaveToFile(fileName As String)
            Dim writer As StreamWriter = Nothing

            Try
                Dim result As String = Serialize()
                Dim file As FileInfo = New FileInfo(fileName)

                writer = file.CreateText()
                writer.WriteLine(result)
                writer.Close()
            Finally
                If writer IsNot Nothing Then
                    writer.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Catches every exception from LoadFromFile(String) and returns it through exception
        ''' together with False.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As xmlTransactionsTransactionBomBomcol, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing

            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(fileName As String, ByRef obj As xmlTransactionsTransactionBomBomcol) As Boolean
            Dim ex As Exception = Nothing
            Return LoadFromFile(fileName, obj, ex)
        End Function

        ''' <summary>
        ''' The whole file is read to a string before Deserialize(String) checks its content.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String) As xmlTransactionsTransactionBomBomcol
            Dim file As FileStream = Nothing
            Dim sr As StreamReader = Nothing

            Try
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file)
                Dim result As String = sr.ReadToEnd()
                sr.Close()
                file.Close()

                Return Deserialize(result)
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
	
	''' <summary>
	''' One table row: document_id, path and row_no attributes plus a flat list of bomcell elements
	''' in document order.
	''' </summary>
	<System.SerializableAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
	Public Class xmlTransactionsTransactionBomBomrow
		
		''' <summary>
		''' Cells keep document order. Nothing here sorts them by col_no or requires one cell per
		''' header column.
		''' </summary>
		Private bomcellField As System.Collections.Generic.List(Of xmlTransactionsTransactionBomBomrowBomcell)

		''' <summary>
		''' UShort, with the same 0 through 65535 range as the bom's document_id. A larger value
		''' makes the row, and any document containing it, fail to load.
		''' </summary>
		Private document_idField As UShort

		Private pathField As String

		''' <summary>
		''' Unsigned 32-bit row number. Rows stay in list order whatever their row_no values are.
		''' </summary>
		Private row_noField As UInteger
		
		Public Sub New()
            ' Created empty, so a bomrow element with no cells reads back with a zero-length list
            ' rather than Nothing.
            bomcellField = New System.Collections.Generic.List(Of xmlTransactionsTransactionBomBomrowBomcell)
		End Sub
		
		''' <summary>
		''' Each cell is written as its own bomcell element directly under bomrow, with no wrapping
		''' element.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute("bomcell")>  _
		Public Property bomcell() As System.Collections.Generic.List(Of xmlTransactionsTransactionBomBomrowBomcell)
			Get
				Return Me.bomcellField
			End Get
			Set
				Me.bomcellField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttributeAttribute()>  _
		Public Property document_id() As UShort
			Get
				Return Me.document_idField
			End Get
			Set
				Me.document_idField = value
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttributeAttribute()>  _
		Public Property path() As String
			Get
				Return Me.pathField
			End Get
			Set
				Me.pathField = value
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttributeAttribute()>  _
		Public Property row_no() As UInteger
			Get
				Return Me.row_noField
			End Get
			Set
				Me.row_noField = value
			End Set
		End Property
        ''' <summary>
        ''' Treats a row as a root type, so a standalone row document must use the class name as its
        ''' root element.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New XmlSerializer(GetType(xmlTransactionsTransactionBomBomrow))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Includes the row's cells, since XmlSerializer writes the full subtree below this object.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim reader As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Dim result As String

            Try
                ms = New MemoryStream()
                Serializer.Serialize(ms, Me)
                ms.Seek(0, SeekOrigin.Begin)
                reader = New StreamReader(ms)
                result = reader.ReadToEnd()
            Finally
                If reader IsNot Nothing Then
                    reader.Dispose()
                End If

                If ms IsNot Nothing Then
                    ms.Dispose()
                End If
            End Try

            Return result
        End Function
        ''' <summary>
        ''' Turns a failed read of a row document into False, with the cause in exception and obj
        ''' left Nothing.
        ''' </summary>
        Public Shared Function Deserialize(xml As String, ByRef obj As xmlTransactionsTransactionBomBomrow, ByRef exception As Exception) As Boolean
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

        Public Shared Function Deserialize(xml As String, ByRef obj As xmlTransactionsTransactionBomBomrow) As Boolean
            Dim ex As Exception = Nothing
            Return Deserialize(xml, obj, ex)
        End Function

        ''' <summary>
        ''' Builds the row and every one of its cells in one call. A bad cell attribute fails the
        ''' whole row.
        ''' </summary>
        Public Shared Function Deserialize(xml As String) As xmlTransactionsTransactionBomBomrow
            Dim reader As StringReader = Nothing

            Try
                reader = New StringReader(xml)
                Return DirectCast(Serializer.Deserialize(XmlReader.Create(reader)), xmlTransactionsTransactionBomBomrow)
            Finally
                If reader IsNot Nothing Then
                    reader.Dispose()
                End If
            End Try
        End Function

        Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing

            Try
                SaveToFile(fileName)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Overwrites an existing file only after Serialize has succeeded.
        ''' </summary>
        Public Overridable Sub SaveToFile(fileName As String)
            Dim writer As StreamWriter = Nothing

            Try
                Dim result As String = Serialize()
                Dim file As FileInfo = New FileInfo(fileName)

                writer = file.CreateText()
                writer.WriteLine(result)
                writer.Close()
            Finally
                If writer IsNot Nothing Then
                    writer.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Collapses I/O errors and parse errors alike into False. The caller tells them apart only
        ''' by the exception type.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As xmlTransactionsTransactionBomBomrow, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing

            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(fileName As String, ByRef obj As xmlTransactionsTransactionBomBomrow) As Boolean
            Dim ex As Exception = Nothing
            Return LoadFromFile(fileName, obj, ex)
        End Function

        ''' <summary>
        ''' Opens the file read-only and closes it before parsing the text it read.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String) As xmlTransactionsTransactionBomBomrow
            Dim file As FileStream = Nothing
            Dim sr As StreamReader = Nothing

            Try
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file)
                Dim result As String = sr.ReadToEnd()
                sr.Close()
                file.Close()

                Return Deserialize(result)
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
	
	''' <summary>
	''' Smallest unit of the tree: a column number and a text value, both written as attributes of
	''' one element.
	''' </summary>
	<System.SerializableAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
	Public Class xmlTransactionsTransactionBomBomrowBomcell
		
		''' <summary>
		''' Unsigned 32-bit. Nothing here ties it to a bomcol in the header, so a cell may name a
		''' column that does not exist.
		''' </summary>
		Private col_noField As UInteger
		
		''' <summary>
		''' Held as text whatever the column contains. Nothing leaves the attribute out, while an
		''' empty string writes value="".
		''' </summary>
		Private valueField As String

        Public Sub New()
        End Sub

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property col_no() As UInteger
            Get
                Return Me.col_noField
            End Get
            Set
                Me.col_noField = value
            End Set
        End Property
		
		''' <summary>
		''' Inside the setter, the unqualified name value is the setter's implicit parameter, not
		''' the property itself, so this line stores the new value.
		''' </summary>
		<System.Xml.Serialization.XmlAttributeAttribute()>  _
		Public Property value() As String
			Get
				Return Me.valueField
			End Get
			Set
				Me.valueField = value
			End Set
		End Property
        ''' <summary>
        ''' Serializer for a cell as a root element, used only when a single cell is saved or loaded
        ''' on its own.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New XmlSerializer(GetType(xmlTransactionsTransactionBomBomrowBomcell))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' For col_no 3 and value "x", the result is a document whose root element carries
        ''' col_no="3" and value="x".
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim reader As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Dim result As String

            Try
                ms = New MemoryStream()
                Serializer.Serialize(ms, Me)
                ms.Seek(0, SeekOrigin.Begin)
                reader = New StreamReader(ms)
                result = reader.ReadToEnd()
            Finally
                If reader IsNot Nothing Then
                    reader.Dispose()
                End If

                If ms IsNot Nothing Then
                    ms.Dispose()
                End If
            End Try

            Return result
        End Function
        ''' <summary>
        ''' Leaves obj Nothing and exception set when the cell XML cannot be read.
        ''' </summary>
        Public Shared Function Deserialize(xml As String, ByRef obj As xmlTransactionsTransactionBomBomrowBomcell, ByRef exception As Exception) As Boolean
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

        Public Shared Function Deserialize(xml As String, ByRef obj As xmlTransactionsTransactionBomBomrowBomcell) As Boolean
            Dim ex As Exception = Nothing
            Return Deserialize(xml, obj, ex)
        End Function

        ''' <summary>
        ''' A missing col_no reads as 0 and a missing value reads as Nothing, so an empty root
        ''' element still produces a cell.
        ''' </summary>
        Public Shared Function Deserialize(xml As String) As xmlTransactionsTransactionBomBomrowBomcell
            Dim reader As StringReader = Nothing

            Try
                reader = New StringReader(xml)
                Return DirectCast(Serializer.Deserialize(XmlReader.Create(reader)), xmlTransactionsTransactionBomBomrowBomcell)
            Finally
                If reader IsNot Nothing Then
                    reader.Dispose()
                End If
            End Try
        End Function

        Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing

            Try
                SaveToFile(fileName)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes the serialized cell followed by a newline, replacing any existing file at
        ''' fileName.
        ''' </summary>
        Public Overridable Sub SaveToFile(fileName As String)
            Dim writer As StreamWriter = Nothing

            Try
                Dim result As String = Serialize()
                Dim file As FileInfo = New FileInfo(fileName)

                writer = file.CreateText()
                writer.WriteLine(result)
                writer.Close()
            Finally
                If writer IsNot Nothing Then
                    writer.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Non-throwing wrapper. On success exception stays Nothing and obj holds the loaded cell.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As xmlTransactionsTransactionBomBomrowBomcell, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing

            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch e As Exception
                exception = e
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(fileName As String, ByRef obj As xmlTransactionsTransactionBomBomrowBomcell) As Boolean
            Dim ex As Exception = Nothing
            Return LoadFromFile(fileName, obj, ex)
        End Function

        ''' <summary>
        ''' Fails with FileNotFoundException for a missing path, and with InvalidOperationException
        ''' when the file's root element is not xmlTransactionsTransactionBomBomrowBomcell.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String) As xmlTransactionsTransactionBomBomrowBomcell
            Dim file As FileStream = Nothing
            Dim sr As StreamReader = Nothing

            Try
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file)
                Dim result As String = sr.ReadToEnd()
                sr.Close()
                file.Close()

                Return Deserialize(result)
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
