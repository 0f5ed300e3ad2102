' Maps one width-range entry, made of two Boolean flags, two Double bounds and a reference string,
' all as attributes of a WidthConditionnedData element. Entries of this type sit in EdgeBand's
' WidthConditionnedDatas list and are written there by EdgeBand's serializer. The members here
' also let a single entry be serialized, saved, loaded and parsed on its own, with Try-style
' overloads that report failure as False.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Namespace MaterialExportXml

<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.eficad.com//SWOODMat"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=true)>  _
Public Class WidthConditionnedData
    
    ''' <summary>
    ''' Both flags are written as "true" or "false"; reading also accepts "1" and "0", and any other
    ''' text fails the whole parse.
    ''' </summary>
    Private strictRangeMinField As Boolean
    
    Private strictRangeMaxField As Boolean
    
    ''' <summary>
    ''' Both bounds are always written, even when 0. No code here keeps WidthRangeMin at or below
    ''' WidthRangeMax, so a minimum of 30 with a maximum of 10 round-trips unchanged.
    ''' </summary>
    Private widthRangeMinField As Double
    
    Private widthRangeMaxField As Double
    
    ''' <summary>
    ''' The only member that can be left out: a Nothing reference writes no Reference attribute.
    ''' </summary>
    Private referenceField As String
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property StrictRangeMin() As Boolean
        Get
            Return Me.strictRangeMinField
        End Get
        Set
            Me.strictRangeMinField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property StrictRangeMax() As Boolean
        Get
            Return Me.strictRangeMaxField
        End Get
        Set
            Me.strictRangeMaxField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property WidthRangeMin() As Double
        Get
            Return Me.widthRangeMinField
        End Get
        Set
            Me.widthRangeMinField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property WidthRangeMax() As Double
        Get
            Return Me.widthRangeMaxField
        End Get
        Set
            Me.widthRangeMaxField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Reference() As String
        Get
            Return Me.referenceField
        End Get
        Set
            Me.referenceField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Private to this class and built once on first use. It serves only the standalone methods
    ''' here; entries nested in EdgeBand are handled by EdgeBand's serializer.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
    
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(WidthConditionnedData))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Rewinds the memory stream after writing so ReadToEnd returns the full XML instead of an
    ''' empty string.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Try
            ms = New System.IO.MemoryStream()
            Serializer.Serialize(ms, Me)
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            sr = New System.IO.StreamReader(ms)
            Return sr.ReadToEnd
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
    ''' Clears both outputs first, so a failed parse returns False with obj Nothing and exception
    ''' set.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As WidthConditionnedData, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = WidthConditionnedData.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As WidthConditionnedData) As Boolean
        Dim exception As System.Exception = Nothing
        Return WidthConditionnedData.Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Expects WidthConditionnedData as the root element, so a whole EdgeBand document passed here
    ''' throws InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As WidthConditionnedData
        Dim sr As System.IO.StringReader = Nothing
        Try
            sr = New System.IO.StringReader(xml)
            Return CType(WidthConditionnedData.Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), WidthConditionnedData)
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function Save(ByVal fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            Save(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Overwrites any existing file with the Serialize result plus a trailing newline.
    ''' </summary>
    Public Overridable Sub Save(ByVal fileName As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            Dim xml As String = Serialize()
            Dim info As New System.IO.FileInfo(fileName)
            sw = info.CreateText
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If sw IsNot Nothing Then
                sw.Dispose()
            End If
        End Try
    End Sub

    Public Shared Function Load(ByVal fileName As String, ByRef obj As WidthConditionnedData, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = WidthConditionnedData.Load(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Load(ByVal fileName As String, ByRef obj As WidthConditionnedData) As Boolean
        Dim exception As System.Exception = Nothing
        Return WidthConditionnedData.Load(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Opens the file read-only, reads it completely, then parses the text with Deserialize; a
    ''' missing file throws before any parsing.
    ''' </summary>
    Public Shared Function Load(ByVal fileName As String) As WidthConditionnedData
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Try
            file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New System.IO.StreamReader(file)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            file.Close()
            Return WidthConditionnedData.Deserialize(xml)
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
