Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Public Class clsObject_Converter


    '/ <summary>
    '/ Serialize an object to String
    '/ </summary>
    Public Function Object_To_Sting(ByVal oObject As Object) As String

        Dim sBuffer As String = String.Empty

        Try
            ' The serializer is built from the runtime type. Object_From_String must therefore be
            ' given that same type to read the XML back.
            Dim oXmlSerializer = New XmlSerializer(oObject.GetType())
            Dim memoryStream = New MemoryStream()
            oXmlSerializer.Serialize(memoryStream, oObject)
            Dim reader = New StreamReader(memoryStream)
            'We are now at the end of the stream, seek to the beginning
            reader.BaseStream.Seek(0, SeekOrigin.Begin)
            'Now read the entire serialized stream to the string
            sBuffer = reader.ReadToEnd()

            reader = Nothing
            oXmlSerializer = Nothing
            memoryStream = Nothing


            Return sBuffer
        Catch
            ' Any failure returns Nothing, including a Nothing argument, where GetType throws.
            ' Save then stores that result.
            Return Nothing
        End Try
    End Function


    '/ <summary>
    '/ serialze object into a xml file
    '/ </summary>
    '/ <param name="oObject">the object to serialize</param>
    '/ <param name="sFileName">the file name</param>
    Public Sub Object_to_XMLFile(ByVal oObject As Object, ByVal sFileName As String)
        ' FileMode.Create overwrites an existing file. Errors opening it or serializing reach the
        ' caller; the file is closed either way.
        Dim serializer As New XmlSerializer(oObject.GetType)

        Dim writer As New System.IO.FileStream(sFileName, System.IO.FileMode.Create)

        Try
            serializer.Serialize(writer, oObject)

        Catch ex As Exception
            Throw
        Finally
            writer.Close()
        End Try
    End Sub

    '/ <summary>
    '/ Deserialize an object from string
    '/ </summary>
    Public Function Object_From_String(ByVal sObjectString As String, ByVal ObjectType As Type) As Object
        Dim xmlSerializer As XmlSerializer

        Try
            Dim oObject As Object
            Dim memoryStream As New MemoryStream()
            Dim writer As New StreamWriter(memoryStream)
            ' On a fresh stream, seeking to the end leaves the position at 0. The newline that
            ' WriteLine adds after the XML is ignored by the deserializer.
            writer.BaseStream.Seek(0, SeekOrigin.End)
            writer.WriteLine(sObjectString)
            writer.Close()

            'The StreamWriter is no longer needed


            'We now have a populated MemoryStream to deserialize
            memoryStream = New MemoryStream(memoryStream.ToArray())

            xmlSerializer = New XmlSerializer(ObjectType)

            oObject = xmlSerializer.Deserialize(memoryStream)
            memoryStream.Close()

            'The MemoryStream is no longer needed
            memoryStream = Nothing


            'The XmlSerializer is no longer needed
            writer = Nothing
            xmlSerializer = Nothing

            Return oObject
        Catch
            ' Malformed XML, or XML that does not match ObjectType, yields Nothing instead of an
            ' exception.
            Return Nothing
        End Try

    End Function


End Class
