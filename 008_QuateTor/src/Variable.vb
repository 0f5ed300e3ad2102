Imports QuateTor.Interfaces

Namespace QuateTor
    ''' <summary>
    ''' The job's variables. Names are given with or without the enclosing "%" and compare
    ''' case-insensitively. Resolve replaces each %NAME% of a known variable by its value.
    ''' </summary>
    Public Class Variable
        Implements IVariable

        Public Sub New(log As LogHelper)
        End Sub

        Public ReadOnly Property List As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) Implements IVariable.List

        ''' <summary>
        ''' Process ids of programs whose COM objects are kept in a variable of the same name.
        ''' </summary>
        Public ReadOnly Property ProcIds As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)

        Private Shared Function Key(name As String) As String
            Return If(name, "").Trim("%"c)
        End Function

        Public Function [Get](name As String) As Object Implements IVariable.Get
            Dim value As Object = Nothing
            List.TryGetValue(Key(name), value)
            Return value
        End Function

        Public Sub [Set](name As String, value As Object) Implements IVariable.Set
            List(Key(name)) = value
        End Sub

        ''' <summary>
        ''' "%A% and %B%" with A=1 gives "1 and %B%" when B is unknown. After an unknown name its
        ''' closing "%" opens the next candidate, so "%x%A%" gives "%x1".
        ''' </summary>
        Public Function Resolve(input As String) As String Implements IVariable.Resolve
            If String.IsNullOrEmpty(input) Then Return input
            Dim result As New Text.StringBuilder
            Dim pos As Integer = 0
            Dim start As Integer = input.IndexOf("%"c)
            While start >= 0
                Dim [end] As Integer = input.IndexOf("%"c, start + 1)
                If [end] < 0 Then Exit While
                Dim name As String = input.Substring(start + 1, [end] - start - 1)
                If name.Length > 0 AndAlso List.ContainsKey(name) Then
                    result.Append(input, pos, start - pos).Append(If(List(name)?.ToString, ""))
                    pos = [end] + 1
                    start = input.IndexOf("%"c, pos)
                Else
                    start = [end]
                End If
            End While
            Return result.Append(input, pos, input.Length - pos).ToString
        End Function
    End Class
End Namespace
