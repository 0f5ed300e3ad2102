' The variable store contract: named values are read and written through Get and Set, and Resolve
' turns an input string into a result string. The raw dictionary is hidden from editor completion.
Imports System.Collections.Generic
Imports System.ComponentModel

Public Interface IVariable

    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
    ReadOnly Property List As Dictionary(Of String, Object)

    Function Resolve(ByVal input As String) As String

    Function [Get](ByVal name As String) As Object
    Sub [Set](ByVal name As String, ByVal value As Object)

End Interface
