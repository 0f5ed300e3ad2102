' Packs a drag-and-drop payload, a class id plus a list of item ids, into bytes with
' DataContractSerializer and reads it back. The two DragDropSer overloads are the write half and
' the read half of that round trip.
Imports System.IO
Imports System.Runtime.Serialization

Namespace DragDropBase
<Serializable()> Public Class DragDropClass
    Public ReadOnly Property ClassGuid As String = ""
    Public ReadOnly Property SolrotiaGuids As New List(Of String)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The ids are copied into this object's own list; Nothing for solrotiaGuids throws.
    ''' </summary>
    Public Sub New(ByVal classGuid As String, ByVal solrotiaGuids As List(Of String))
        _ClassGuid = classGuid
        Me.SolrotiaGuids.AddRange(solrotiaGuids)
    End Sub

    Public Shared Function DragDropSer(ByVal bytes As Byte()) As DragDropClass
        Dim cls As DragDropClass = Nothing
        ' Nothing bytes, a read that throws, or a result of another type all give Nothing, so
        ' callers must check the return value.
        If bytes IsNot Nothing Then
            Try
                Dim ms As New MemoryStream(bytes)
                Dim ser As New DataContractSerializer(GetType(DragDropClass))
                cls = TryCast(ser.ReadObject(ms), DragDropClass)
            Catch ex As Exception
            End Try
        End If
        Return cls
    End Function

    Public Shared Function DragDropSer(ByVal cls As DragDropClass) As Byte()
        Dim ms As New MemoryStream
        Dim ser As New DataContractSerializer(GetType(DragDropClass))
        ser.WriteObject(ms, cls)
        ' ToArray returns only the bytes that were written, not the stream's whole internal
        ' buffer.
        Return ms.ToArray()
    End Function

End Class
End Namespace
