Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Namespace MaterialExportXml
    
    ''' <summary>
    ''' The root element is ArrayOfEdgeBand in the namespace given here, and a root with another
    ''' name or namespace fails to load. IsNullable lets the root be an xsi:nil element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.eficad.com//SWOODMat"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=true)>  _
    Public Class ArrayOfEdgeBand
        
        ''' <summary>
        ''' Each item becomes its own EdgeBand element directly under the root, with no wrapper
        ''' element. A Nothing item is written as an xsi:nil element.
        ''' </summary>
        Private edgeBandField As List(Of EdgeBand)
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("EdgeBand", IsNullable:=true)>  _
        Public Property EdgeBand() As List(Of EdgeBand)
            Get
                Return Me.edgeBandField
            End Get
            Set
                Me.edgeBandField = value
            End Set
        End Property
        
        Private Shared sSerializer As XmlSerializer
        
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                ' Built on first use and kept for later calls.
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(ArrayOfEdgeBand))
                End If
                Return sSerializer
            End Get
        End Property
        
        '''<summary>
        '''Serializes current ArrayOfEdgeBand object into an XML document
        '''</summary>
        '''<returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            Try
                ms = New MemoryStream()
                Serializer.Serialize(ms, Me)
                ' Serialize leaves the position at the end. Without rewinding, ReadToEnd would
                ' return an empty string.
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms)
                Return sr.ReadToEnd
            Finally
                sr?.Dispose()
                ms?.Dispose()
            End Try
        End Function
        
        '''<summary>
        '''Deserializes workflow markup into an ArrayOfEdgeBand object
        '''</summary>
        '''<param name="xml">string workflow markup to deserialize</param>
        '''<param name="obj">Output ArrayOfEdgeBand object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ArrayOfEdgeBand, ByRef exception As System.Exception) As Boolean
            ' Both outputs are cleared first, so on False obj is Nothing and exception holds the
            ' cause.
            exception = Nothing
            obj = Nothing
            Try
                ' True can still come with obj Nothing when the root is marked xsi:nil.
                obj = Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function
        
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ArrayOfEdgeBand) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function
        
        Public Shared Function Deserialize(ByVal xml As String) As ArrayOfEdgeBand
            Dim sr As System.IO.StringReader = Nothing
            Try
                ' A Nothing xml throws here. Default reader settings apply, so a document with a
                ' DOCTYPE fails to load.
                sr = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), ArrayOfEdgeBand)
            Finally
                sr?.Dispose()
            End Try
        End Function
        
        '''<summary>
        '''Serializes current ArrayOfEdgeBand object into file
        '''</summary>
        '''<param name="fileName">full path of outupt xml file</param>
        '''<param name="exception">output Exception value if failed</param>
        '''<returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function Save(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                ' This goes through the overridable Save, so an override of that also changes this
                ' form.
                Me.Save(fileName)
                Return True
            Catch e As System.Exception
                exception = e
                Return False
            End Try
        End Function
        
        Public Overridable Sub Save(ByVal fileName As String)
            Dim sw As StreamWriter = Nothing
            Try
                ' The XML is built before the file is opened, so a failure here leaves an existing
                ' file as it was.
                Dim xmlString As String = Me.Serialize
                
                Dim xmlfile As FileInfo = New System.IO.FileInfo(fileName)
                
                ' This creates or overwrites the file and fails if its folder is missing. A line
                ' break follows the XML.
                sw = xmlfile.CreateText
                sw.WriteLine(xmlString)
                sw.Close()
            Finally
                sw?.Dispose()
            End Try
        End Sub
        
        '''<summary>
        '''Deserializes xml markup from file into an ArrayOfEdgeBand object
        '''</summary>
        '''<param name="fileName">string xml file to load and deserialize</param>
        '''<param name="obj">Output ArrayOfEdgeBand object</param>
        '''<param name="exception">output Exception value if deserialize failed</param>
        '''<returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Load(ByVal fileName As String, ByRef obj As ArrayOfEdgeBand, ByRef exception As System.Exception) As Boolean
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
        
        Public Shared Function Load(ByVal fileName As String, ByRef obj As ArrayOfEdgeBand) As Boolean
            Dim exception As System.Exception = Nothing
            Return Load(fileName, obj, exception)
        End Function
        
        Public Shared Function Load(ByVal fileName As String) As ArrayOfEdgeBand
            Dim xml As String
            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' Fails if the file is missing or another process has it open for writing.
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                
                sr = New StreamReader(fs)
                xml = sr.ReadToEnd
                sr.Close()
                
                fs.Close()
                
                Return Deserialize(xml)
            Finally
                fs?.Dispose()
                sr?.Dispose()
            End Try
        End Function
    End Class
End Namespace
