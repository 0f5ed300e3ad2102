Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' BinaryFormatter requires this attribute. The stored field names come from the property names, so
''' renaming either property stops earlier bytes from reading back.
''' </summary>
<Serializable()>
Public Class DragDropClass

    Property [ClassGuid] As String = ""
    Property [DpsGuid] As String = ""

    Public Sub New()
    End Sub

    Public Sub New(classGuid As String, dpsGuid As String)
        Me.ClassGuid = classGuid
        Me.DpsGuid = dpsGuid
    End Sub


    ''' <summary>
    ''' Deserialize a Drag'n'Drop class to drag object
    ''' </summary>
    ''' <param name="bytes">Serialized DragDrop class</param>
    ''' <returns>DragDropClass or Nothing</returns>
    Public Shared Function DragDropSer(ByVal bytes As Byte()) As DragDropClass
        Dim ret As DragDropClass = Nothing
        ' A Nothing input returns Nothing without attempting to read.
        If Not bytes Is Nothing Then
            Try
                Dim ms As New MemoryStream(bytes)
                Dim bf As New BinaryFormatter
                bf.Binder = New DragDropBinder
                ' Any failure, including empty or malformed bytes or a rejected type, is
                ' swallowed, and the function returns Nothing.
                ret = TryCast(bf.Deserialize(ms), DragDropClass)
            Catch ex As Exception
            End Try
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Serialize a Drag'n'Drop DragDropClass to bytes
    ''' </summary>
    ''' <param name="cls">DragDropClass</param>
    Public Shared Function DragDropSer(ByVal cls As DragDropClass) As Byte()
        Dim ms As New MemoryStream
        Dim bf As New BinaryFormatter
        bf.Serialize(ms, cls)
        Return ms.ToArray
    End Function

    ''' <summary>
    ''' Allows only DragDropClass to be read from drag data
    ''' </summary>
    Private NotInheritable Class DragDropBinder
        Inherits SerializationBinder

        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            ' The match uses only the full type name. The assembly name is ignored.
            If typeName = GetType(DragDropClass).FullName Then
                Return GetType(DragDropClass)
            End If
            ' Throwing stops deserialization, and DragDropSer catches it.
            Throw New SerializationException("Type not allowed: " & typeName)
        End Function
    End Class

End Class
