' Round-trips a two-level object tree between XML text, files and objects using XmlSerializer. The
' root type xml owns one xmlTransactions, which in turn owns one xmlTransactionsTransaction, and
' each constructor creates its child so a new tree already has both levels. Each class keeps its
' own lazily built serializer and offers the same chain: Serialize writes to memory and returns a
' string, SaveToFile writes that string to disk, and LoadFromFile reads a whole file before
' passing the text to Deserialize. The overloads returning Boolean wrap the throwing versions,
' turning any exception into False and passing the exception back by reference.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Xml
Imports System.IO

Namespace EPDM
<System.Serializable(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234")> _
Public Class xml
    
    ''' <summary>
    ''' Because the constructor fills this field, loading XML that lacks the child element leaves
    ''' this default object in place rather than Nothing; XmlSerializer builds the instance with the
    ''' parameterless constructor and calls the setter only when the element is present.
    ''' </summary>
    Private transactionsField As xmlTransactions

    ''' <summary>
    ''' Shared by every instance of xml, built on first access through Serializer and never reset,
    ''' so the cost of constructing an XmlSerializer is paid once per process.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
    
    '''<remarks/>
    Public Sub New()
        MyBase.New
        Me.transactionsField = New xmlTransactions
    End Sub
    
    '''<remarks/>
    Public Property transactions() As xmlTransactions
        Get
            Return Me.transactionsField
        End Get
        Set
            Me.transactionsField = value
        End Set
    End Property
    
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(xml))
            End If
            Return sSerializer
        End Get
    End Property
    
    '''<remarks/>
    Public Overridable Function Serialize() As String
        Dim sReader As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream
            ' XmlSerializer leaves the stream positioned after the last byte it wrote.
            Serializer.Serialize(ms, Me)

            ' Rewinding is required; without it ReadToEnd starts at the end of the stream and
            ' returns an empty string.
            ms.Seek(0, System.IO.SeekOrigin.Begin)

            sReader = New System.IO.StreamReader(ms)
            Return sReader.ReadToEnd

        Finally
            ' Disposing the reader also closes the memory stream; the later ms.Dispose is a
            ' repeated call that Stream permits, and it does the closing when the reader was never
            ' created.
            If (sReader IsNot Nothing) Then
                sReader.Dispose()
            End If

            If (ms IsNot Nothing) Then
                ms.Dispose()
            End If
        End Try
    End Function
    
    '''<remarks/>
    Public Shared Function Deserialize(xml As String, ByRef obj As xml, ByRef exception As System.Exception) As Boolean
        ' Both ByRef values are reset first, so on failure the caller sees obj as Nothing together
        ' with the caught exception, and on success exception is Nothing.
        exception = Nothing
        obj = Nothing

        Try
            ' Here xml is the string parameter, so this call resolves to the single-argument
            ' overload, which throws.
            obj = Deserialize(xml)
            Return True

        Catch ex As Exception
            exception = ex
            Return False

        End Try
    End Function
    
    '''<remarks/>
    Public Shared Function Deserialize(xml As String, ByRef obj As xml) As Boolean
        ' Behaves like the three-argument form but discards the exception, so callers learn only
        ' True or False.
        Dim exception As System.Exception = Nothing

        Return Deserialize(xml, obj, exception)
    End Function
    
    '''<remarks/>
    Public Shared Function Deserialize(xml As String) As xml
        Dim sReader As System.IO.StringReader = Nothing

        Try
            ' A Nothing input makes the StringReader constructor throw ArgumentNullException;
            ' malformed or mismatched XML surfaces from XmlSerializer.Deserialize as
            ' InvalidOperationException.
            sReader = New System.IO.StringReader(xml)
            ' The second argument of CType names the xml type, not the string parameter of the
            ' same name.
            Return (CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sReader)), xml))

        Finally
            If (sReader IsNot Nothing) Then
                sReader.Dispose()
            End If
        End Try
    End Function
    
    '''<remarks/>
    Public Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName)
            Return True

        Catch ex As Exception
            exception = ex
            Return False

        End Try
    End Function
    
    '''<remarks/>
    Public Overridable Sub SaveToFile(fileName As String)
        Dim sWriter As System.IO.StreamWriter = Nothing

        Try
            ' Serializing before the file is opened means a serialization error leaves any
            ' existing file untouched.
            Dim xml As String = Serialize

            Dim xmlInfo As System.IO.FileInfo = New System.IO.FileInfo(fileName)
            ' CreateText creates the file or truncates an existing one and writes UTF-8.
            sWriter = xmlInfo.CreateText

            '  Remove unwanted text
            Dim removeText As String = " xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"""
            ' Only this exact text, in this order and with these single spaces, is removed;
            ' declarations laid out any other way pass through unchanged.
            xml = xml.Replace(removeText, String.Empty)

            sWriter.WriteLine(xml)
            sWriter.Close()

        Finally
            If (sWriter IsNot Nothing) Then
                sWriter.Dispose()
            End If
        End Try
    End Sub
    
    '''<remarks/>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As xml, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing

        Try
            ' A missing file makes the FileStream constructor throw FileNotFoundException, which
            ' this wrapper reports as False.
            obj = LoadFromFile(fileName)
            Return True

        Catch ex As Exception
            exception = ex
            Return False

        End Try
    End Function
    
    '''<remarks/>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As xml) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    '''<remarks/>
    Public Shared Function LoadFromFile(fileName As String) As xml
        Dim file As System.IO.FileStream = Nothing
        Dim sReader As System.IO.StreamReader = Nothing

        Dim xml As String

        Try
            ' FileMode.Open requires the file to exist, and FileAccess.Read lets a read-only file
            ' be opened.
            file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)

            sReader = New System.IO.StreamReader(file)
            xml = sReader.ReadToEnd()

            ' Both handles are closed before parsing, so the file is released while Deserialize
            ' runs; the Dispose calls in Finally are harmless repeats on success and do the
            ' closing when reading threw.
            sReader.Close()
            file.Close()

            Return Deserialize(xml)

        Finally
            If (file IsNot Nothing) Then
                file.Dispose()
            End If

            If (sReader IsNot Nothing) Then
                sReader.Dispose()
            End If
        End Try
    End Function
End Class

    
    '''<remarks/>
<System.Serializable(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234")> _
Public Class xmlTransactions
    
    Private transactionField As xmlTransactionsTransaction

    ''' <summary>
    ''' Kept separate from the serializer in xml because this one is built for xmlTransactions as
    ''' the root type.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
    
    '''<remarks/>
    Public Sub New()
        MyBase.New
        ' Creating the child here means a new instance serializes with the nested element present.
        Me.transactionField = New xmlTransactionsTransaction
    End Sub
    
    '''<remarks/>
    Public Property transaction() As xmlTransactionsTransaction
        Get
            Return Me.transactionField
        End Get
        Set
            Me.transactionField = value
        End Set
    End Property
    
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(xmlTransactions))
            End If
            Return sSerializer
        End Get
    End Property
    
    '''<remarks/>
    Public Overridable Function Serialize() As String
        Dim sReader As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream
            ' The same rewind-then-read sequence as in xml.Serialize applies here.
            Serializer.Serialize(ms, Me)

            ms.Seek(0, System.IO.SeekOrigin.Begin)

            sReader = New System.IO.StreamReader(ms)
            Return sReader.ReadToEnd

        Finally
            If (sReader IsNot Nothing) Then
                sReader.Dispose()
            End If

            If (ms IsNot Nothing) Then
                ms.Dispose()
            End If
        End Try
    End Function
    
    '''<remarks/>
    Public Shared Function Deserialize(xml As String, ByRef obj As xmlTransactions, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing

        Try
            obj = xmlTransactions.Deserialize(xml)
            Return True

        Catch ex As Exception
            exception = ex
            Return False

        End Try
    End Function
    
    '''<remarks/>
    Public Shared Function Deserialize(xml As String, ByRef obj As xmlTransactions) As Boolean
        Dim exception As System.Exception = Nothing

        Return Deserialize(xml, obj, exception)
    End Function
    
    '''<remarks/>
    Public Shared Function Deserialize(xml As String) As xmlTransactions
        Dim sReader As System.IO.StringReader = Nothing

        Try
            sReader = New System.IO.StringReader(xml)
            Return (CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sReader)), xmlTransactions))

        Finally
            If (sReader IsNot Nothing) Then
                sReader.Dispose()
            End If
        End Try
    End Function
    
    '''<remarks/>
    Public Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName)
            Return True

        Catch ex As Exception
            exception = ex
            Return False

        End Try
    End Function
    
    '''<remarks/>
    Public Overridable Sub SaveToFile(fileName As String)
        Dim sWriter As System.IO.StreamWriter = Nothing

        Try
            Dim xml As String = Serialize

            Dim xmlInfo As System.IO.FileInfo = New System.IO.FileInfo(fileName)
            sWriter = xmlInfo.CreateText

            ' Unlike xml.SaveToFile, this writes the namespace declarations exactly as serialized,
            ' without stripping them.
            sWriter.WriteLine(xml)
            sWriter.Close()

        Finally
            If (sWriter IsNot Nothing) Then
                sWriter.Dispose()
            End If
        End Try
    End Sub
    
    '''<remarks/>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As xmlTransactions, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing

        Try
            obj = xmlTransactions.LoadFromFile(fileName)
            Return True

        Catch ex As Exception
            exception = ex
            Return False

        End Try
    End Function
    
    '''<remarks/>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As xmlTransactions) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    '''<remarks/>
    Public Shared Function LoadFromFile(fileName As String) As xmlTransactions
        Dim file As System.IO.FileStream = Nothing
        Dim sReader As System.IO.StreamReader = Nothing

        Dim xml As String

        Try
            ' The text is read in full and both handles are closed before Deserialize runs, as in
            ' xml.LoadFromFile.
            file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)

            sReader = New System.IO.StreamReader(file)
            xml = sReader.ReadToEnd()

            sReader.Close()
            file.Close()

            Return Deserialize(xml)

        Finally
            If (file IsNot Nothing) Then
                file.Dispose()
            End If

            If (sReader IsNot Nothing) Then
                sReader.Dispose()
            End If
        End Try
    End Function
End Class

End Namespace
