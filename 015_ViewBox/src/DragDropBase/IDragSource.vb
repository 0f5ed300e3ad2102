Namespace DragDropBase
''' <summary>
''' Supplies the data a drag starts with and its type.
''' </summary>
Friend Interface IDragSource

    Property DataToDrag As Object
    Property DragDataType As Type

End Interface
End Namespace
